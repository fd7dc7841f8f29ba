Imports System.IO
Imports System.Net
Imports System.IO.Compression
Imports System.Threading

''' <summary>
''' Downloads a ZIP, pulls out the executable at its root, and writes a batch script that swaps that
''' executable in once this process has exited. It also records the new version in version.ini,
''' launches the script and exits the application. The work runs on a background task, and every UI
''' change is marshalled back to the form's thread.
''' </summary>
Public Class frmUpdaterUpdate

    Private zipURL As String = ""
    Private tempZip As String = ""
    Private tempDir As String = ""
    Private extractedExe As String = "" ' Ruta completa al ejecutable extraído
    Private myStartupPath As String = ""
    Private myFileName As String = ""
    Private batchFile As String = ""
    ''' <summary>
    ''' Written as the Version= value of the [Updater] section in version.ini.
    ''' </summary>
    Private newVersion As Integer = 0
    ''' <summary>
    ''' Only the exact, case-sensitive "ES" selects Spanish in T. Any other value, including "es",
    ''' gives English.
    ''' </summary>
    Private currentLang As String = "ES"

    Private lblTitle As Label
    Private lblStatus As Label
    Private progBack As Panel
    Private progFore As Panel
    Private lblPct As Label

    ' Colores del tema
    Private ReadOnly C_Bg As Color = Color.FromArgb(28, 31, 38)
    Private ReadOnly C_Text As Color = Color.FromArgb(230, 232, 236)
    Private ReadOnly C_Primary As Color = Color.FromArgb(108, 90, 255)

    ' Control de cierre
    Private allowClose As Boolean = False

    Public Sub New(zipUrl As String, startupPath As String, fileName As String, newVer As Integer, lang As String)
        InitializeComponent()
        Me.zipURL = zipUrl
        myStartupPath = startupPath
        myFileName = fileName
        newVersion = newVer
        currentLang = lang

        ' The ZIP lives inside tempDir. So clearing tempDir at the start of DoUpdate also removes
        ' a ZIP left by an earlier attempt, and extraction writes next to the ZIP.
        tempZip = Path.Combine(myStartupPath, "UpdateTemp", "updater.zip")
        tempDir = Path.Combine(myStartupPath, "UpdateTemp")
        batchFile = Path.Combine(myStartupPath, "launcher_update.bat")

        BuildUI()
    End Sub

    ' ========== TRADUCCIÓN ==========
    Private Function T(key As String) As String
        ' Both branches return an unknown key unchanged, so a missing translation shows the raw
        ' key instead of failing.
        If currentLang = "ES" Then
            Select Case key
                Case "UpdatingUpdater" : Return "Actualizando Actualizador..."
                Case "Downloading" : Return "Descargando actualizador..."
                Case "Extracting" : Return "Extrayendo archivos..."
                Case "Preparing" : Return "Preparando instalación..."
                Case "Finishing" : Return "Finalizando..."
                Case "PreparingStatus" : Return "Preparando..."
                Case "Downloaded" : Return "Descarga completada"
                Case "ExeFound" : Return "Ejecutable encontrado"
                Case "Source" : Return "Origen"
                Case "Target" : Return "Destino"
                Case "BatchCreated" : Return "Script batch creado"
                Case "Starting" : Return "Iniciando instalación..."
                Case "Started" : Return "Instalación iniciada. El programa se cerrará automáticamente..."
                Case Else : Return key
            End Select
        Else
            Select Case key
                Case "UpdatingUpdater" : Return "Updating Updater..."
                Case "Downloading" : Return "Downloading updater..."
                Case "Extracting" : Return "Extracting files..."
                Case "Preparing" : Return "Preparing installation..."
                Case "Finishing" : Return "Finishing..."
                Case "PreparingStatus" : Return "Preparing..."
                Case "Downloaded" : Return "Download completed"
                Case "ExeFound" : Return "Executable found"
                Case "Source" : Return "Source"
                Case "Target" : Return "Target"
                Case "BatchCreated" : Return "Batch script created"
                Case "Starting" : Return "Starting installation..."
                Case "Started" : Return "Installation started. The program will close automatically..."
                Case Else : Return key
            End Select
        End If
    End Function

    ' ========== INTERFAZ ==========
    Private Sub BuildUI()
        ' With no border or control box there is no title-bar close. Form_FormClosing also cancels
        ' any other close request until allowClose is set.
        FormBorderStyle = FormBorderStyle.None
        BackColor = C_Bg
        Size = New Size(500, 200)
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        MinimizeBox = False
        MaximizeBox = False
        AddHandler FormClosing, AddressOf Form_FormClosing

        ' The widths below come from ClientSize, so Size must be set first. A borderless 500-pixel
        ' form gives 460-pixel labels and bar.
        lblTitle = New Label With {
            .Text = T("UpdatingUpdater"),
            .Font = New Font("Segoe UI", 14, FontStyle.Bold),
            .ForeColor = C_Text,
            .AutoSize = False,
            .Width = ClientSize.Width - 40,
            .Height = 30,
            .Left = 20,
            .Top = 20,
            .TextAlign = ContentAlignment.MiddleLeft
        }
        Controls.Add(lblTitle)

        lblStatus = New Label With {
            .Text = T("PreparingStatus"),
            .Font = New Font("Segoe UI", 9),
            .ForeColor = Color.FromArgb(190, 196, 206),
            .AutoSize = False,
            .Width = ClientSize.Width - 40,
            .Height = 20,
            .Left = 20,
            .Top = 60,
            .TextAlign = ContentAlignment.MiddleLeft
        }
        Controls.Add(lblStatus)

        progBack = New Panel With {
            .Height = 20,
            .BackColor = Color.FromArgb(60, 60, 60),
            .Left = 20,
            .Top = 90,
            .Width = ClientSize.Width - 40
        }
        Controls.Add(progBack)

        ' The fill panel sits inside progBack at its origin with zero width. UpdateProgress widens
        ' it to show progress.
        progFore = New Panel With {
            .Height = 20,
            .BackColor = C_Primary,
            .Left = 0,
            .Top = 0,
            .Width = 0
        }
        progBack.Controls.Add(progFore)

        lblPct = New Label With {
            .Text = "0%",
            .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .ForeColor = C_Text,
            .AutoSize = False,
            .Width = 50,
            .Height = 20,
            .TextAlign = ContentAlignment.MiddleRight
        }
        ' Right-aligns the percentage inside the bar: 460 - 50 = 410.
        lblPct.Left = progBack.Width - lblPct.Width
        lblPct.Top = 0
        progBack.Controls.Add(lblPct)
        ' Keeps the percentage text above progFore as the fill grows underneath it.
        lblPct.BringToFront()
    End Sub

    ' ========== INICIAR ACTUALIZACIÓN ==========
    Public Sub StartUpdate()
        ' Returns at once. DoUpdate runs on a thread-pool thread, so the sleeps and the blocking
        ' download wait never freeze the form.
        Task.Run(Sub()
                     Try
                         DoUpdate()
                     Catch ex As Exception
                         ' ShowError touches controls, so the call goes through Invoke on the
                         ' form's thread. This needs the form's handle to exist.
                         Invoke(New Action(Of String)(AddressOf ShowError), ex.Message)
                     End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' Progress runs through fixed steps: the download fills 0–50, extraction 50–55, script
    ''' preparation 75–85, the version.ini update 95, and the launch 100. Any exception ends up in
    ''' ShowError, which closes the form without running the script.
    ''' </summary>
    Private Sub DoUpdate()
        Try
            ' 1. Descargar (quitando lo que dejó un intento anterior)
            If Directory.Exists(tempDir) Then Directory.Delete(tempDir, True)
            Directory.CreateDirectory(tempDir)

            UpdateStatus(T("Downloading"), 0)

            ' Turns the asynchronous download into a blocking wait on this background thread. The
            ' completion handler sets the event after success, error or cancellation.
            Dim downloadCompleted As New ManualResetEvent(False)
            Dim downloadError As Exception = Nothing

            Using wc As New WebClient()
                wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                AddHandler wc.DownloadProgressChanged, AddressOf DownloadProgressChanged
                ' The error is recorded before the event is set, so the check after WaitOne sees
                ' it.
                AddHandler wc.DownloadFileCompleted, Sub(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
                                                         If e.Error IsNot Nothing Then
                                                             downloadError = e.Error
                                                         End If
                                                         downloadCompleted.Set()
                                                     End Sub

                wc.DownloadFileAsync(New Uri(zipURL), tempZip)
                ' WaitOne returns False only when ten minutes pass without completion. That case
                ' becomes an exception with its own message.
                If Not downloadCompleted.WaitOne(TimeSpan.FromMinutes(10)) Then
                    Throw New Exception("La descarga tardó demasiado tiempo")
                End If
                If downloadError IsNot Nothing Then
                    Throw downloadError
                End If
            End Using

            ' 50 matches the top of the half-scale used by DownloadProgressChanged.
            UpdateStatus(T("Downloaded"), 50)

            ' Verificar que el archivo existe y tiene tamaño
            Dim zipInfo As New FileInfo(tempZip)
            ' A zero-byte file means nothing usable arrived, so the method stops here instead of
            ' failing later inside the ZIP reader.
            If zipInfo.Length = 0 Then
                Throw New Exception("El archivo descargado está vacío o corrupto")
            End If

            Threading.Thread.Sleep(200)

            ' 2. Extraer
            UpdateStatus(T("Extracting"), 50)
            ' Entries are written into the same folder that holds updater.zip.
            ZipFile.ExtractToDirectory(tempZip, tempDir)

            ' Buscar el ejecutable en la carpeta extraída
            Dim exeFiles() As String = Directory.GetFiles(tempDir, "*.exe", SearchOption.TopDirectoryOnly)
            If exeFiles.Length > 0 Then
                extractedExe = exeFiles(0)
                UpdateStatus($"{T("ExeFound")}: {Path.GetFileName(extractedExe)}", 55)
            Else
                Throw New Exception("No se encontró ningún ejecutable en el ZIP")
            End If

            ' 3. Crear batch para reemplazar el actualizador
            UpdateStatus(T("Preparing"), 75)

            Dim sourceExe As String = extractedExe
            Dim extractedFileName As String = Path.GetFileName(sourceExe)
            ' The target keeps the extracted file's name, not myFileName. A renamed executable is
            ' therefore placed beside the old one, and the old one is then deleted by the script.
            Dim updaterTargetPath As String = Path.Combine(myStartupPath, extractedFileName)
            Dim currentUpdaterPath As String = Path.Combine(myStartupPath, myFileName)

            UpdateStatus($"{T("Source")}: {Path.GetFileName(sourceExe)} -> {T("Target")}: {extractedFileName}", 80)

            ' In order, the script waits 5 seconds for this process to exit, then deletes the old
            ' executable only if its name differs case-insensitively (/i) from the new one. It
            ' then copies the new file with overwrite, starts it, removes the ZIP and temp folder,
            ' and finally deletes itself. For example, Updater.exe and UpdaterV2.exe gives delete
            ' plus copy, while equal names give only the overwriting copy.
            Dim script As String = "@echo off" & vbCrLf &
                "title Actualizando Actualizador" & vbCrLf &
                "chcp 65001 >nul" & vbCrLf &
                "cd /d """ & myStartupPath & """" & vbCrLf &
                "echo ========================================" & vbCrLf &
                "echo    Actualizando Actualizador" & vbCrLf &
                "echo ========================================" & vbCrLf &
                "echo." & vbCrLf &
                "echo Esperando a que el programa se cierre..." & vbCrLf &
                "timeout /t 5 /nobreak > nul" & vbCrLf &
                "echo." & vbCrLf &
                "echo Eliminando ejecutable anterior..." & vbCrLf &
                "if exist """ & currentUpdaterPath & """ (" & vbCrLf &
                "  if /i not """ & Path.GetFileName(currentUpdaterPath) & """==""" & extractedFileName & """ (" & vbCrLf &
                "    del """ & currentUpdaterPath & """>nul 2>&1" & vbCrLf &
                "    echo [OK] Ejecutable anterior eliminado: " & Path.GetFileName(currentUpdaterPath) & vbCrLf &
                "  )" & vbCrLf &
                ")" & vbCrLf &
                "echo." & vbCrLf &
                "echo Copiando nuevo actualizador..." & vbCrLf &
                "echo   Desde: " & Path.GetFileName(sourceExe) & vbCrLf &
                "echo   Hacia: " & extractedFileName & vbCrLf &
                "echo." & vbCrLf &
                "if exist """ & sourceExe & """ (" & vbCrLf &
                "  copy /Y """ & sourceExe & """ """ & updaterTargetPath & """>nul 2>&1" & vbCrLf &
                "  if exist """ & updaterTargetPath & """ (" & vbCrLf &
                "    echo [OK] Actualizador copiado exitosamente como: " & extractedFileName & vbCrLf &
                "    echo." & vbCrLf &
                "    echo Iniciando nuevo actualizador..." & vbCrLf &
                "    timeout /t 1 /nobreak > nul" & vbCrLf &
                "    start """" """ & updaterTargetPath & """" & vbCrLf &
                "    timeout /t 2 /nobreak > nul" & vbCrLf &
                "    echo Limpiando archivos temporales..." & vbCrLf &
                "    del """ & tempZip & """>nul 2>&1" & vbCrLf &
                "    rmdir /s /q """ & tempDir & """>nul 2>&1" & vbCrLf &
                "    timeout /t 1 /nobreak > nul" & vbCrLf &
                "    del """ & batchFile & """>nul 2>&1" & vbCrLf &
                "    echo." & vbCrLf &
                "    echo [OK] Actualizacion completada!" & vbCrLf &
                "    timeout /t 2 /nobreak > nul" & vbCrLf &
                "  ) else (" & vbCrLf &
                "    echo [ERROR] No se pudo copiar el actualizador" & vbCrLf &
                "    echo." & vbCrLf &
                "    pause" & vbCrLf &
                "  )" & vbCrLf &
                ") else (" & vbCrLf &
                "  echo [ERROR] No se encontro el archivo fuente" & vbCrLf &
                "  echo   Ruta: " & sourceExe & vbCrLf &
                "  echo." & vbCrLf &
                "  pause" & vbCrLf &
                ")"

            ' File.WriteAllText writes UTF-8. The script's chcp 65001 switches the console to the
            ' UTF-8 code page so accented paths and text read correctly.
            File.WriteAllText(batchFile, script)

            UpdateStatus(T("BatchCreated"), 85)

            ' 4. Actualizar version.ini
            Dim versionIniPath As String = Path.Combine(myStartupPath, "version.ini")
            ' Rewrites the file line by line and keeps every line except Version= lines inside
            ' [Updater].
            If File.Exists(versionIniPath) Then
                Dim lines() As String = File.ReadAllLines(versionIniPath)
                Dim sb As New Text.StringBuilder()
                Dim inUpdaterSection As Boolean = False
                Dim versionUpdated As Boolean = False

                For Each ln As String In lines
                    Dim trimmed As String = ln.Trim()
                    ' The section header test is case-sensitive, and any other line starting with
                    ' "[" ends the section. The key test ignores case, so "version=3" in [Updater]
                    ' also becomes "Version=" plus newVersion.
                    If trimmed.StartsWith("[Updater]") Then
                        inUpdaterSection = True
                        sb.AppendLine(ln)
                    ElseIf trimmed.StartsWith("[") Then
                        inUpdaterSection = False
                        sb.AppendLine(ln)
                    ElseIf inUpdaterSection AndAlso trimmed.StartsWith("Version=", StringComparison.OrdinalIgnoreCase) Then
                        sb.AppendLine("Version=" & newVersion.ToString())
                        versionUpdated = True
                    Else
                        sb.AppendLine(ln)
                    End If
                Next

                ' When no Version= line was replaced, the original lines are kept and a new
                ' [Updater] section is appended. If a keyless [Updater] already existed, the file
                ' then contains two such headers.
                If Not versionUpdated Then
                    Dim sb2 As New Text.StringBuilder()
                    For Each ln As String In lines
                        sb2.AppendLine(ln)
                    Next
                    sb2.AppendLine()
                    sb2.AppendLine("[Updater]")
                    sb2.AppendLine("Version=" & newVersion.ToString())
                    File.WriteAllText(versionIniPath, sb2.ToString())
                Else
                    File.WriteAllText(versionIniPath, sb.ToString())
                End If
            Else
                ' With no version.ini at all, the file is created with game version 0, this
                ' updater's version and Spanish as the language.
                Dim defaultContent As New Text.StringBuilder()
                defaultContent.AppendLine("[Game]")
                defaultContent.AppendLine("Version=0")
                defaultContent.AppendLine()
                defaultContent.AppendLine("[Updater]")
                defaultContent.AppendLine("Version=" & newVersion.ToString())
                defaultContent.AppendLine()
                defaultContent.AppendLine("[Settings]")
                defaultContent.AppendLine("Language=ES")
                File.WriteAllText(versionIniPath, defaultContent.ToString())
            End If

            UpdateStatus(T("Finishing"), 95)
            ' These sleeps only give the user time to read each status message.
            Threading.Thread.Sleep(1000)

            ' Esperar un poco más para asegurar que todo esté listo
            UpdateStatus(T("Preparing"), 98)
            Threading.Thread.Sleep(500)

            ' Ejecutar el batch y cerrar el programa
            Dim psi As New ProcessStartInfo With {
                .FileName = batchFile,
                .WindowStyle = ProcessWindowStyle.Normal,
                .CreateNoWindow = False,
                .UseShellExecute = True,
                .WorkingDirectory = myStartupPath
            }

            UpdateStatus(T("Starting"), 100)
            Threading.Thread.Sleep(1000)

            ' Ejecutar el batch
            Process.Start(psi)
            Threading.Thread.Sleep(1000)

            UpdateStatus(T("Started"), 100)
            Threading.Thread.Sleep(3000)

            ' Cerrar el formulario antes de salir
            Me.Invoke(Sub() CloseForm())
            Threading.Thread.Sleep(500)

            ' Ends the application's message loops from this background thread once the form has
            ' closed.
            Application.Exit()

        Catch ex As Exception
            ' The same path as StartUpdate's handler. The message box is shown on the form's
            ' thread, and the form closes afterwards.
            Invoke(Sub() ShowError(ex.Message))
        End Try
    End Sub

    ' ========== CALLBACKS ==========
    Private Sub DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        ' The download fills only the first half of the bar. For example, 80 % downloaded shows as
        ' CInt(80 * 0.5) = 40.
        Dim percent As Integer = CInt(e.ProgressPercentage * 0.5)
        ' This event may arrive off the form's thread. UpdateProgress marshals the update itself.
        UpdateProgress(percent)
    End Sub

    ''' <summary>
    ''' When called off the form's thread, the method re-runs itself there through Invoke. Invoke
    ''' blocks the caller until the label and bar are updated.
    ''' </summary>
    Private Sub UpdateStatus(text As String, progress As Integer)
        If Me.InvokeRequired Then
            Invoke(Sub() UpdateStatus(text, progress))
            Exit Sub
        End If
        lblStatus.Text = text
        UpdateProgress(progress)
        Application.DoEvents()
    End Sub

    Private Sub UpdateProgress(percent As Integer)
        If Me.InvokeRequired Then
            Invoke(Sub() UpdateProgress(percent))
            Exit Sub
        End If
        ' Clamped to 0–100 so the fill never goes negative or past the bar. With a 460-pixel bar,
        ' 75 gives 460 * 75 / 100 = 345 pixels.
        If percent < 0 Then percent = 0
        If percent > 100 Then percent = 100
        progFore.Width = CInt(progBack.Width * percent / 100)
        lblPct.Text = percent.ToString() & "%"
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Marshals itself like UpdateStatus. The message box blocks until dismissed, and only then is
    ''' the form allowed to close.
    ''' </summary>
    Private Sub ShowError(message As String)
        If Me.InvokeRequired Then
            Invoke(Sub() ShowError(message))
            Exit Sub
        End If
        MessageBox.Show("Error al actualizar el actualizador:" & vbCrLf & message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        allowClose = True
        Close()
    End Sub

    ''' <summary>
    ''' Cancels every close request, such as Alt+F4 or a close from code, while allowClose is still
    ''' False.
    ''' </summary>
    Private Sub Form_FormClosing(sender As Object, e As FormClosingEventArgs)
        If Not allowClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Any exception during closing is swallowed, so the background thread continues to
    ''' Application.Exit either way.
    ''' </summary>
    Private Sub CloseForm()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() CloseForm())
            Else
                allowClose = True
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
