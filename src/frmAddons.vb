Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class frmAddons
    ''' <summary>
    ''' Catalogue entries currently on screen, in list order. ParseAddonsList clears and refills it
    ''' together with the panels in pnlAddons, so the two always describe the same set.
    ''' </summary>
    Private addonsList As New List(Of AddonInfo)()
    ''' <summary>
    ''' Folder keys of installed addons, filled from version.ini or the legacy addons.txt before the
    ''' catalogue is parsed. ParseAddonsList checks each entry's trimmed Folder against this set.
    ''' The set uses the default comparer, so "Fps_Boost" and "fps_boost" count as different keys.
    ''' </summary>
    Private installedAddons As New HashSet(Of String)()
    ''' <summary>
    ''' SetBaseURL fills the four URL fields. They stay empty until it is called, so it has to run
    ''' before the form's Load event; otherwise LoadAddonsList builds its request from an empty URL
    ''' and falls into test mode.
    ''' </summary>
    Private baseURL As String = ""
    Private filelistBaseURL As String = ""
    Private addonsURL As String = ""
    Private addonsListURL As String = ""
    Private currentLang As String = "ES"
    ' Dentro de [Addons], solo estas secciones la cierran; las demás son de addons
    Private ReadOnly systemSections As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "Game", "Updater", "Settings"
    }

    ''' <summary>
    ''' Every control below is created in code by BuildUI rather than by the designer, so all of
    ''' them are Nothing until Load has run.
    ''' </summary>
    Private pnlMain As Panel
    Private pnlHeader As Panel
    Private lblTitle As Label
    Private btnClose As PictureBox
    Private pnlContent As Panel
    Private pnlAddons As Panel
    Private pnlProgress As Panel
    Private lblProgress As Label
    ''' <summary>
    ''' The progress bar is two plain panels. progBar is the grey track and progFill is a child
    ''' whose width UpdateProgress sets to the percentage of the track width.
    ''' </summary>
    Private progBar As Panel
    Private progFill As Panel
    Private lblProgressText As Label
    ''' <summary>
    ''' This label is hidden until the catalogue download fails. Its Visible flag is also the
    ''' test-mode switch that InstallAddon reads to choose between a simulated install and a real
    ''' error message.
    ''' </summary>
    Private lblTestMode As Label

    ' Paleta
    Private ReadOnly C_Bg As Color = Color.FromArgb(28, 31, 38)
    Private ReadOnly C_Text As Color = Color.FromArgb(230, 232, 236)
    Private ReadOnly C_TextMuted As Color = Color.FromArgb(190, 196, 206)
    ''' <summary>
    ''' C_Primary marks the "install" state on buttons and fills the progress bar. C_Danger marks
    ''' the "uninstall" state. CreateAddonPanel and UpdateAddonButton both rely on this mapping.
    ''' </summary>
    Private ReadOnly C_Primary As Color = Color.FromArgb(108, 90, 255)
    Private ReadOnly C_Success As Color = Color.FromArgb(76, 175, 80)
    Private ReadOnly C_Warning As Color = Color.FromArgb(255, 142, 74)
    Private ReadOnly C_Danger As Color = Color.FromArgb(200, 60, 60)

    ''' <summary>
    ''' One catalogue row: the text fields parsed from a list line, plus the controls
    ''' CreateAddonPanel builds for it. Folder is the key for everything else: it names the server
    ''' directory, the entry in installedAddons and the addon's section inside [Addons] in
    ''' version.ini.
    ''' </summary>
    Private Class AddonInfo
        Public Name As String
        Public Description As String
        Public ImageUrl As String
        Public Folder As String
        ''' <summary>
        ''' Drives ToggleAddon and the button text. Install, simulation and uninstall flip it only
        ''' after their work finishes.
        ''' </summary>
        Public IsInstalled As Boolean = False
        Public InstallButton As Button
        Public AddonPanel As Panel
        Public AddonImage As PictureBox
        Public AddonName As Label
        Public AddonDesc As Label
    End Class

    ' Drag
    Private dragging As Boolean = False
    ''' <summary>
    ''' The offset from the form's top-left corner to the cursor, captured when the mouse is pressed
    ''' on the header. It lets DoDrag move the form without the window jumping under the cursor.
    ''' </summary>
    Private dragX As Integer = 0
    Private dragY As Integer = 0

    ''' <summary>
    ''' The borderless window has a fixed size: minimum and maximum both equal 900x600, so it cannot
    ''' be resized. The header drag handlers take the place of the title bar that
    ''' FormBorderStyle.None removes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.BackColor = C_Bg
        Me.Size = New Size(900, 600)
        Me.MinimumSize = New Size(900, 600)
        Me.MaximumSize = New Size(900, 600)
    End Sub

    Public Sub SetBaseURL(ByVal baseUrlForFilelist As String, ByVal lang As String, Optional ByVal baseUrlForAddons As String = "")
        filelistBaseURL = baseUrlForFilelist
        currentLang = lang

        ' Si no se proporciona baseUrlForAddons, usar la raíz del servidor
        If String.IsNullOrEmpty(baseUrlForAddons) Then
            Dim uri As New Uri(baseUrlForFilelist)
            ' Extraer solo el esquema, dominio y puerto del servidor
            baseURL = uri.Scheme & "://" & uri.Host & If(uri.Port <> -1 AndAlso uri.Port <> 80 AndAlso uri.Port <> 443, ":" & uri.Port, "") & "/"
        Else
            ' Usar el baseUrlForAddons proporcionado
            baseURL = baseUrlForAddons
        End If

        ' Construir las URLs de addons a partir de la URL base
        addonsURL = baseURL & "addons/"
        ' The catalogue file always sits directly inside the addons directory.
        addonsListURL = addonsURL & "addons.txt"

        Log("Base URL (addons): " & baseURL)
        Log("Filelist Base URL: " & filelistBaseURL)
        Log("Addons URL: " & addonsURL)
        Log("Addons List URL: " & addonsListURL)
    End Sub

    ''' <summary>
    ''' The order matters. BuildUI must create pnlAddons before parsing adds panels to it.
    ''' LoadInstalledAddons must fill installedAddons before LoadAddonsList, because each entry's
    ''' IsInstalled and button state are fixed when its panel is created.
    ''' </summary>
    Private Sub frmAddons_Load(sender As Object, e As EventArgs) Handles Me.Load
        BuildUI()
        LoadInstalledAddons()
        LoadAddonsList()
    End Sub


    ''' <summary>
    ''' Builds the whole window in code: a header with title, test-mode label and close box; a
    ''' scrollable content area for addon cards; and a bottom progress strip that stays hidden until
    ''' an install starts. It runs once per form instance, from Load.
    ''' </summary>
    Private Sub BuildUI()
        pnlMain = New Panel With {.Dock = DockStyle.Fill, .BackColor = C_Bg}
        Me.Controls.Add(pnlMain)

        ' Header
        pnlHeader = New Panel With {
            .Height = 50,
            .Dock = DockStyle.Top,
            .BackColor = Color.FromArgb(40, 44, 52)
        }
        ' The header is docked Top inside pnlMain. Its drag handlers are attached at the end of
        ' BuildUI.
        pnlMain.Controls.Add(pnlHeader)

        lblTitle = New Label With {
            .Text = "Complementos del Juego",
            .Font = New Font("Segoe UI", 14, FontStyle.Bold),
            .ForeColor = C_Text,
            .AutoSize = True,
            .Left = 20,
            .Top = 15
        }
        pnlHeader.Controls.Add(lblTitle)

        ' Label para modo de prueba
        lblTestMode = New Label With {
            .Text = "Modo de Prueba",
            .Font = New Font("Segoe UI", 9, FontStyle.Italic),
            .ForeColor = C_Warning,
            .AutoSize = True,
            .Left = 20,
            .Top = 35,
            .Visible = False
        }
        pnlHeader.Controls.Add(lblTestMode)

        ' Botón close
        btnClose = New PictureBox With {
            .SizeMode = PictureBoxSizeMode.Zoom,
            .Width = 24,
            .Height = 24,
            .Top = 13,
            .Left = pnlHeader.Width - 40,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Cursor = Cursors.Hand,
            .BackColor = Color.Transparent
        }
        ' The close image comes from the project resources. If the key is missing the box stays
        ' blank but can still be clicked to close.
        LoadAssetInto(btnClose, "btn_close")
        AddHandler btnClose.Click, Sub() Me.Close()
        pnlHeader.Controls.Add(btnClose)

        ' Content
        pnlContent = New Panel With {
            .Dock = DockStyle.Fill,
            .BackColor = C_Bg,
            .Padding = New Padding(20)
        }
        pnlMain.Controls.Add(pnlContent)
        ' WinForms docks controls in reverse z-order. Moving the Fill panel to the front makes it
        ' dock after both the Top header and the Bottom progress strip, which is added later, so
        ' it gets only the space between them.
        pnlContent.BringToFront() ' El relleno se acopla al final, debajo del encabezado

        ' Addons panel
        pnlAddons = New Panel With {
            .Dock = DockStyle.Fill,
            .BackColor = Color.Transparent,
            .AutoScroll = True
        }
        ' AutoScroll lets the list scroll vertically when the cards, stacked 120 px apart, outgrow
        ' the visible area.
        pnlContent.Controls.Add(pnlAddons)

        ' Progress panel
        pnlProgress = New Panel With {
            .Height = 60,
            .Dock = DockStyle.Bottom,
            .BackColor = Color.FromArgb(40, 44, 52),
            .Visible = False
        }
        ' The progress strip is docked Bottom but starts hidden. InstallAddon shows it, and it is
        ' hidden again on success, failure or after simulation.
        pnlMain.Controls.Add(pnlProgress)

        lblProgress = New Label With {
            .Text = "Instalando complemento...",
            .Font = New Font("Segoe UI", 10),
            .ForeColor = C_Text,
            .Left = 20,
            .Top = 10,
            .AutoSize = True
        }
        pnlProgress.Controls.Add(lblProgress)

        ' Barra de progreso.
        progBar = New Panel With {
            .Height = 10,
            .BackColor = Color.FromArgb(60, 60, 60),
            .Left = 20,
            .Top = 35,
            .Width = pnlProgress.Width - 40
        }
        ' The width was computed from the strip's pre-layout width. Anchoring left and right keeps
        ' the same margins once docking stretches the strip.
        progBar.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlProgress.Controls.Add(progBar)

        ' The fill is 8 px tall inside a 10 px track and starts at zero width. Only its Width
        ' changes during a download.
        progFill = New Panel With {
            .Height = 8,
            .BackColor = C_Primary,
            .Left = 0,
            .Top = 0,
            .Width = 0
        }
        progBar.Controls.Add(progFill)

        ' Label porcentual.
        lblProgressText = New Label With {
            .Text = "0%",
            .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .ForeColor = C_Text,
            .BackColor = Color.Transparent,
            .AutoSize = False,
            .Width = 60,
            .Height = 16
        }
        ' The percentage label sits right-aligned above the track: 18 px higher, so at Top 17 with
        ' the track at 35. It is anchored to the right edge so it follows the strip's width.
        lblProgressText.Left = pnlProgress.Width - 80
        lblProgressText.Top = progBar.Top - 18
        lblProgressText.TextAlign = ContentAlignment.MiddleRight
        lblProgressText.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        pnlProgress.Controls.Add(lblProgressText)
        ' Brought to the front so the track, added earlier, cannot cover it where the two overlap.
        lblProgressText.BringToFront()

        ' Drag
        AddHandler pnlHeader.MouseDown, AddressOf StartDrag
        ' Only the header panel receives these handlers, so pressing on the title label or the
        ' close box does not start a drag.
        AddHandler pnlHeader.MouseMove, AddressOf DoDrag
        AddHandler pnlHeader.MouseUp, AddressOf EndDrag
    End Sub

    ''' <summary>
    ''' Fills installedAddons from disk. version.ini is read first. From the [Addons] header on,
    ''' every later bracketed header line is added as an addon name, because the flag is never
    ''' cleared once it is set. Only if that yields nothing is the older addons.txt read and
    ''' migrated. Every error is caught and logged, leaving the set as far as it got.
    ''' </summary>
    Private Sub LoadInstalledAddons()
        Try
            Dim iniPath As String = Path.Combine(Application.StartupPath, "version.ini")
            If File.Exists(iniPath) Then
                ' Leer addons instalados desde la sección [Addons]
                Dim lines As String() = File.ReadAllLines(iniPath)
                Dim inAddonsSection As Boolean = False
                For Each line As String In lines
                    Dim trimmedLine = line.Trim()
                    ' StartsWith is used, so a header with trailing text such as "[Addons] x"
                    ' still opens the section.
                    If trimmedLine.StartsWith("[Addons]") Then
                        inAddonsSection = True
                    ElseIf trimmedLine.StartsWith("[") Then
                        If inAddonsSection Then
                            ' The brackets are stripped by position. For example, "[fps_boost]"
                            ' becomes "fps_boost".
                            Dim addonName = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                            If Not String.IsNullOrWhiteSpace(addonName) Then
                                installedAddons.Add(addonName)
                                Log("Addon instalado detectado: " & addonName)
                            End If
                        Else
                            inAddonsSection = False
                        End If
                    End If
                Next
                Log("Total de addons instalados detectados: " & installedAddons.Count.ToString())
            End If

            ' Legacy path. In addons.txt each "[name]" line starts an addon and the following
            ' non-blank lines are its installed file paths. Each addon is marked installed as it
            ' is read, and the data is then rewritten into version.ini.
            If installedAddons.Count = 0 Then
                Dim addonsPath As String = Path.Combine(Application.StartupPath, "addons.txt")
                If File.Exists(addonsPath) Then
                    Try
                        Dim lines As String() = File.ReadAllLines(addonsPath)
                        Dim addons As New Dictionary(Of String, List(Of String))

                        Dim currentAddon As String = ""
                        For Each line As String In lines
                            Dim trimmedLine As String = line.Trim()
                            ' Blank lines are skipped. Lines that come before any header are
                            ' ignored, because currentAddon is still empty.
                            If String.IsNullOrWhiteSpace(trimmedLine) Then Continue For

                            If trimmedLine.StartsWith("[") AndAlso trimmedLine.EndsWith("]") Then
                                currentAddon = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                                If Not addons.ContainsKey(currentAddon) Then
                                    addons(currentAddon) = New List(Of String)()
                                    installedAddons.Add(currentAddon)
                                End If
                            ElseIf Not String.IsNullOrEmpty(currentAddon) Then
                                addons(currentAddon).Add(trimmedLine)
                            End If
                        Next

                        ' Migrar a version.ini
                        If addons.Count > 0 Then
                            For Each kvp In addons
                                ' The first SaveAddonFilesList call finds no [Addons] data and
                                ' addons.txt still present, so it migrates the whole file and
                                ' deletes it itself. Later calls then read the entries back from
                                ' version.ini and overwrite them with the same lists.
                                SaveAddonFilesList(kvp.Key, kvp.Value)
                            Next
                            ' By now the first SaveAddonFilesList call has normally deleted the
                            ' file already. File.Delete does not throw for a missing file, so this
                            ' line is harmless in that case.
                            File.Delete(addonsPath)
                            Log("Migrado addons.txt a version.ini en LoadInstalledAddons")
                        End If
                    Catch ex As Exception
                        Log("Error migrando addons.txt en LoadInstalledAddons: " & ex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            Log("Error cargando addons instalados: " & ex.Message)
        End Try
    End Sub

    Private Sub SaveInstalledAddons()
        ' El guardado se maneja por addon en SaveAddonFilesList cuando se instala
        ' No es necesario implementar nada aquí ya que cada addon guarda su lista de archivos
        ' al instalarse, y se remueve al desinstalarse.
    End Sub

    ''' <summary>
    ''' Downloads the catalogue synchronously on the UI thread, with a 5 s timeout. Any failure
    ''' falls back to the built-in sample list and shows the test-mode label: a DNS error, a
    ''' timeout, an HTTP error status (which WebRequest raises as an exception) or an exception
    ''' while parsing. That label later enables simulated installs.
    ''' </summary>
    Private Sub LoadAddonsList()
        Try
            Dim request As WebRequest = WebRequest.Create(addonsListURL)
            request.Timeout = 5000
            Using response As WebResponse = request.GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim addonsText As String = reader.ReadToEnd()
                    ParseAddonsList(addonsText)
                    Log("Addons cargados desde servidor exitosamente")
                End Using
            End Using
        Catch ex As Exception
            ' Modo de prueba: cargar addons de ejemplo
            LoadExampleAddons()
            lblTestMode.Visible = True
            Log("Modo de prueba activado - No se pudo conectar al servidor: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Four sample entries in the same "Name|Description|Folder|Image" format the server list uses,
    ''' so they go through the normal parser and panel code.
    ''' </summary>
    Private Sub LoadExampleAddons()
        ' Datos de prueba para desarrollo
        Dim exampleData As String = "Aumentar los FPS|Mejora el rendimiento del juego aumentando los FPS|fps_boost|fps_boost.png" & vbCrLf &
                                   "Interface Classic|Restaura la interfaz clásica de Lineage II|classic_ui|classic_ui.png" & vbCrLf &
                                   "Pack de Sonidos|Agrega nuevos efectos de sonido al juego|sound_pack|sound_pack.png" & vbCrLf &
                                   "Modo Oscuro|Cambia la interfaz a un tema oscuro|dark_mode|dark_mode.png"

        ParseAddonsList(exampleData)
    End Sub

    ''' <summary>
    ''' Rebuilds the catalogue from text. Each line has the form "Name|Description|Folder[|Image]".
    ''' Lines starting with "#" and lines with fewer than three fields are skipped. For example,
    ''' "A|B|c" gives an entry with folder "c" and no image, so no download is tried. Cards are
    ''' stacked at y = 20, 140, 260, ...: 100 px tall plus a 20 px gap.
    ''' </summary>
    Private Sub ParseAddonsList(ByVal addonsText As String)
        ' Clearing both the panels and the list first means a second call replaces the catalogue
        ' instead of appending duplicate cards.
        pnlAddons.Controls.Clear()
        addonsList.Clear()

        ' CRLF is listed before the single characters so a Windows line ending counts as one
        ' separator. RemoveEmptyEntries drops the blank lines this would otherwise produce.
        Dim lines As String() = addonsText.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        Dim yPos As Integer = 20

        For Each line As String In lines
            ' The line is not trimmed before the "#" test, so an indented "#" line is treated as
            ' data. It is then skipped only if it has fewer than three fields.
            If String.IsNullOrWhiteSpace(line) OrElse line.StartsWith("#") Then Continue For

            Dim parts As String() = line.Split("|"c)
            If parts.Length >= 3 Then
                Dim addon As New AddonInfo With {
                    .Name = parts(0).Trim(),
                    .Description = parts(1).Trim(),
                    .Folder = parts(2).Trim(),
                    .ImageUrl = If(parts.Length > 3, parts(3).Trim(), ""),
                    .IsInstalled = installedAddons.Contains(parts(2).Trim())
                }

                CreateAddonPanel(addon, yPos)
                addonsList.Add(addon)
                ' The next card's top moves down by the card height (100) plus a 20 px gap.
                yPos += 120
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one card: an 80x80 image on the left, the name and description from x = 100, and the
    ''' toggle button bottom-right. Widths come from pnlAddons.ClientSize at creation time. The
    ''' Left|Right anchors then keep the card, description and button in step when the list's width
    ''' changes.
    ''' </summary>
    Private Sub CreateAddonPanel(ByVal addon As AddonInfo, ByVal yPos As Integer)
        ' Panel principal del addon
        addon.AddonPanel = New Panel With {
            .Height = 100,
            .Width = pnlAddons.ClientSize.Width,
            .Left = 0,
            .Top = yPos,
            .BackColor = Color.FromArgb(40, 44, 52),
            .BorderStyle = BorderStyle.None
        }
        addon.AddonPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlAddons.Controls.Add(addon.AddonPanel)

        ' Imagen del addon (izquierda)
        addon.AddonImage = New PictureBox With {
            .SizeMode = PictureBoxSizeMode.Zoom,
            .Width = 80,
            .Height = 80,
            .Left = 10,
            .Top = 10,
            .BackColor = Color.Transparent
        }

        ' The picture box is added before the image download so the card shows its frame even if
        ' the download fails.
        addon.AddonPanel.Controls.Add(addon.AddonImage)

        ' Cargar imagen si se proporciona URL
        If Not String.IsNullOrEmpty(addon.ImageUrl) Then
            ' This download runs synchronously for each card while the form loads, so slow image
            ' hosts delay the window's first paint.
            LoadAddonImage(addon)
        End If

        ' Nombre del addon
        addon.AddonName = New Label With {
            .Text = addon.Name,
            .Font = New Font("Segoe UI", 12, FontStyle.Bold),
            .ForeColor = C_Text,
            .Left = 100,
            .Top = 15,
            .AutoSize = True
        }
        addon.AddonPanel.Controls.Add(addon.AddonName)

        ' Descripción del addon
        addon.AddonDesc = New Label With {
            .Text = addon.Description,
            .Font = New Font("Segoe UI", 9),
            .ForeColor = C_TextMuted,
            .Left = 100,
            .Top = 40,
            .Width = addon.AddonPanel.Width - 240,
            .Height = 32
        }
        ' The description is 240 px narrower than the card, which leaves room on the right for the
        ' 110 px button and its margins.
        addon.AddonDesc.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        addon.AddonPanel.Controls.Add(addon.AddonDesc)

        ' Botón de instalación
        addon.InstallButton = New Button With {
            .Width = 110,
            .Height = 32,
            .Top = 68,
            .Left = addon.AddonPanel.Width - 125,
            .FlatStyle = FlatStyle.Flat,
            .Cursor = Cursors.Hand,
            .Font = New Font("Segoe UI", 9, FontStyle.Bold)
        }
        addon.InstallButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        addon.InstallButton.FlatAppearance.BorderSize = 0
        ' These are the hover and press colours for the "install" state. The installed branch
        ' below overrides them. UpdateAddonButton repeats the same two colour sets, so any change
        ' must be made in both places.
        addon.InstallButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(120, 102, 255)
        addon.InstallButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(88, 70, 235)

        If addon.IsInstalled Then
            addon.InstallButton.Text = "Desinstalar"
            addon.InstallButton.BackColor = C_Danger
            addon.InstallButton.ForeColor = Color.White
            addon.InstallButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(220, 80, 80)
            addon.InstallButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(180, 40, 40)
        Else
            addon.InstallButton.Text = "Instalar"
            addon.InstallButton.BackColor = C_Primary
            addon.InstallButton.ForeColor = Color.White
        End If

        ' The lambda captures this addon instance, so each button toggles its own entry. The
        ' handler is attached once and reads IsInstalled on every click.
        AddHandler addon.InstallButton.Click, Sub() ToggleAddon(addon)
        addon.AddonPanel.Controls.Add(addon.InstallButton)
    End Sub

    ''' <summary>
    ''' Image URL = addonsURL + Folder + "/" + ImageUrl. For example,
    ''' ".../addons/fps_boost/fps_boost.png". The download is synchronous. Any failure, whether
    ''' network, HTTP or an undecodable image, is swallowed and leaves the picture box empty.
    ''' </summary>
    Private Sub LoadAddonImage(ByVal addon As AddonInfo)
        Try
            Dim imageUrl As String = addonsURL & addon.Folder & "/" & addon.ImageUrl
            Using client As New WebClient()
                client.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                Dim imageData As Byte() = client.DownloadData(imageUrl)
                Using stream As New MemoryStream(imageData)
                    addon.AddonImage.Image = Image.FromStream(stream)
                End Using
            End Using
        Catch
            ' Si falla la carga de imagen, no hacer nada
        End Try
    End Sub

    ''' <summary>
    ''' Routes the click by the current IsInstalled value. Both branches update the flag and the
    ''' button when they succeed.
    ''' </summary>
    Private Sub ToggleAddon(ByVal addon As AddonInfo)
        If addon.IsInstalled Then
            UninstallAddon(addon)
        Else
            InstallAddon(addon)
        End If
    End Sub

    ''' <summary>
    ''' Three phases. First, probe a fixed list of client folder names on the server for ZIP files.
    ''' Then download each ZIP with progress. Then extract each entry under the game folder and
    ''' record the relative paths in version.ini. installationStarted becomes True only after a ZIP
    ''' has been fully extracted, and the catch block uses it to pick simulation, a plain error or a
    ''' partial-install warning.
    ''' </summary>
    Private Sub InstallAddon(ByVal addon As AddonInfo)
        ' Mostrar progreso
        pnlProgress.Visible = True
        lblProgress.Text = "Instalando: " & addon.Name
        ' Lets the now-visible progress strip paint before the blocking network probes that
        ' follow.
        Application.DoEvents()

        Dim installationStarted As Boolean = False

        Try
            Dim addonbase As String = addonsURL & addon.Folder & "/"
            Log("Detectando carpetas automáticamente para: " & addon.Folder)

            Dim selectedFolders As New List(Of String)
            Dim installedFiles As New List(Of String)

            ' Detectar carpetas disponibles automáticamente
            ' Primero intentar listar el contenido de la carpeta de addons
            Dim folders As String() = {
                "System", "system",
                "UI", "ui",
                "data", "Data",
                "system-e", "system-eu",
                "systextures", "SysTextures"
            }
            ' Case-insensitive so "System" and "system" map to the same key. The candidate array
            ' still lists both casings, because server paths may be case-sensitive.
            Dim zipFilesByFolder As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

            ' Each candidate folder is tried with up to three detection methods, in order. First,
            ' parse an HTML directory listing for .zip links. Otherwise, send a HEAD request for
            ' "<folder>/<folder>.zip". Failing that, send a HEAD request for "<folder>/<addon
            ' folder>.zip". The outer empty Catch means one bad folder never stops the others.
            For Each folder As String In folders
                Try
                    Dim zipFilesForFolder As New List(Of String)
                    Try
                        Dim folderUrl As String = addonbase & folder & "/"
                        ' Intentar obtener lista de archivos desde el servidor
                        Using wc As New WebClient()
                            wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                            Dim html As String = wc.DownloadString(folderUrl)
                            ' Captures quoted href values ending in ".zip". For example,
                            ' href="/addons/fps_boost/UI/skin.zip" gives "skin.zip" once the path
                            ' before the last "/" is cut off.
                            Dim zipPattern As New Regex("<a[^>]+href=[""']([^""']+\.zip)[""']", RegexOptions.IgnoreCase)
                            Dim zipMatches As MatchCollection = zipPattern.Matches(html)
                            For Each m As Match In zipMatches
                                Dim zipName As String = m.Groups(1).Value
                                If zipName.Contains("/") Then zipName = zipName.Substring(zipName.LastIndexOf("/"c) + 1)
                                If zipName.Contains("?") Then zipName = zipName.Substring(0, zipName.IndexOf("?"c))
                                ' This is LINQ's Contains with a case-insensitive comparer, so
                                ' "Skin.zip" and "skin.zip" in the same listing are downloaded
                                ' only once.
                                If Not zipFilesForFolder.Contains(zipName, StringComparer.OrdinalIgnoreCase) Then
                                    zipFilesForFolder.Add(zipName)
                                    Log("Detectado ZIP en listado para " & folder & ": " & zipName)
                                End If
                            Next
                        End Using
                    Catch ex As Exception
                        Log("No se pudo listar contenido de " & folder & ": " & ex.Message)
                    End Try

                    ' No listing, or no ZIP links in it. A 2 s HEAD request counts as "present"
                    ' only if it gets a success response; a 404 or a timeout raises and is
                    ' swallowed.
                    If zipFilesForFolder.Count = 0 Then
                        Dim zipUrl As String = addonbase & folder & "/" & folder & ".zip"
                        Try
                            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(zipUrl)
                            req.Method = "HEAD"
                            req.Timeout = 2000
                            Using resp As System.Net.WebResponse = req.GetResponse()
                                zipFilesForFolder.Add(folder & ".zip")
                                Log("Detectado ZIP para " & folder & ": " & folder & ".zip")
                            End Using
                        Catch
                        End Try

                        If zipFilesForFolder.Count = 0 Then
                            Dim addonZipUrl As String = addonbase & folder & "/" & addon.Folder & ".zip"
                            Try
                                Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(addonZipUrl)
                                req.Method = "HEAD"
                                req.Timeout = 2000
                                Using resp As System.Net.WebResponse = req.GetResponse()
                                    zipFilesForFolder.Add(addon.Folder & ".zip")
                                    Log("Detectado ZIP para " & folder & ": " & addon.Folder & ".zip")
                                End Using
                            Catch
                            End Try
                        End If
                    End If

                    ' Only folders with at least one ZIP are selected, and their ZIP list is
                    ' stored under the folder name for the download phase.
                    If zipFilesForFolder.Count > 0 Then
                        selectedFolders.Add(folder)
                        zipFilesByFolder(folder) = zipFilesForFolder
                        Log("Carpeta detectada: " & folder & " con " & zipFilesForFolder.Count & " archivo(s) ZIP")
                    End If
                Catch
                End Try
            Next

            ' Nothing found on the server. The exception reaches the catch with
            ' installationStarted still False, which leads to either simulation in test mode or an
            ' error dialog.
            If selectedFolders.Count = 0 Then
                Throw New Exception("No se encontraron carpetas para instalar en el addon")
            End If

            ' Calcular número total de archivos ZIP para el progress
            Dim totalZips As Integer = 0
            ' The ZIP count over all folders scales the overall progress. Each ZIP gets an equal
            ' share of the bar, whatever its size.
            For Each folder As String In selectedFolders
                If zipFilesByFolder.ContainsKey(folder) Then
                    totalZips += zipFilesByFolder(folder).Count
                Else
                    totalZips += 1
                End If
            Next
            Dim downloadedZips As Integer = 0

            ' Procesar cada carpeta detectada
            For i As Integer = 0 To selectedFolders.Count - 1
                Dim folder As String = selectedFolders(i)

                ' Determinar los archivos ZIP a descargar para esta carpeta
                Dim zipFilesList As List(Of String)
                If zipFilesByFolder.ContainsKey(folder) Then
                    zipFilesList = zipFilesByFolder(folder)
                Else
                    zipFilesList = New List(Of String)
                    zipFilesList.Add(folder & ".zip")
                End If

                ' Procesar cada archivo ZIP encontrado en esta carpeta
                For Each zipFileName As String In zipFilesList
                    Dim zipUrl As String = addonbase & folder & "/" & zipFileName
                    Log("Descargando ZIP: " & zipFileName & " desde carpeta " & folder & " (" & zipUrl & ")")

                    ' Builds a flat local temp file name. For example, folder "UI" with ZIP "my
                    ' skin.zip" gives "temp_addon_UI_my_skin.zip" in the startup folder.
                    Dim tempZipName As String = zipFileName.Replace(".zip", "").Replace(" ", "_").Replace("/", "_")
                    Dim tempZip As String = Path.Combine(Application.StartupPath, "temp_addon_" & folder & "_" & tempZipName & ".zip")
                    Try
                        Using wc As New WebClient()
                            wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                            ' The counter is increased before the download starts, so inside the
                            ' handler (downloadedZips - 1) is the number of ZIPs already finished.
                            ' For example, with totalZips = 4, the third ZIP at 50% gives 2*100/4
                            ' + 50/4 = 62.5, which CInt rounds to 62. The lambda reads the
                            ' variable itself, not a copy.
                            downloadedZips += 1
                            AddHandler wc.DownloadProgressChanged, Sub(sender, e)
                                                                       Dim percent As Integer = CInt(((downloadedZips - 1) * 100 / totalZips) + (e.ProgressPercentage / totalZips))
                                                                       UpdateProgress(percent)
                                                                   End Sub
                            ' Descarga asíncrona para que avance la barra de progreso
                            Dim descarga As Task = wc.DownloadFileTaskAsync(zipUrl, tempZip)
                            ' WebClient raises its progress and completion events through the UI
                            ' thread's message queue. This loop keeps pumping messages until the
                            ' task ends, so the bar moves and the window stays responsive.
                            ' GetResult then rethrows any download error into the catch below.
                            While Not descarga.IsCompleted
                                Application.DoEvents()
                                Thread.Sleep(10)
                            End While
                            descarga.GetAwaiter().GetResult()
                        End Using

                        Dim fileInfo As New FileInfo(tempZip)
                        ' A zero-byte download is treated as a failure of this ZIP, not of the
                        ' whole install.
                        If fileInfo.Length = 0 Then
                            Throw New Exception("El archivo descargado está vacío o corrupto")
                        End If

                        ' Extraer ZIP
                        Using archive As ZipArchive = ZipFile.OpenRead(tempZip)
                            For Each entry As ZipArchiveEntry In archive.Entries
                                If String.IsNullOrEmpty(entry.Name) Then Continue For

                                ' Ignorar entradas dentro del ZIP que contengan 'addons' en la ruta
                                Dim normalizedEntry = entry.FullName.Replace("/", "\").TrimStart("\"c)
                                ' An entry such as "System/l2.ini" inside the System ZIP becomes
                                ' "l2.ini", so ZIPs built with or without the folder prefix both
                                ' land in the same place.
                                If normalizedEntry.StartsWith(folder & "\", StringComparison.OrdinalIgnoreCase) Then
                                    normalizedEntry = normalizedEntry.Substring(folder.Length + 1)
                                End If
                                ' This is a substring test on the lower-cased path, so
                                ' "textures\myaddons.utx" is skipped as well as an "addons\"
                                ' directory.
                                If normalizedEntry.ToLowerInvariant().Contains("addons") Then
                                    Log("Ignorando entrada del ZIP que contiene 'addons': " & entry.FullName)
                                    Continue For
                                End If

                                ' Buscar carpeta existente para instalar los archivos
                                Dim installFolder = FindExistingFolder(folder)
                                If String.IsNullOrEmpty(installFolder) Then installFolder = folder

                                Dim destPath As String = Path.Combine(Application.StartupPath, installFolder, normalizedEntry)
                                ' The combined path is compared after full-path resolution, so
                                ' entries with ".." segments that climb out of the game folder are
                                ' logged and skipped.
                                If Not IsPathInsideFolder(Application.StartupPath, destPath) Then
                                    Log("Ignorando entrada del ZIP fuera de la carpeta del juego: " & entry.FullName)
                                    Continue For
                                End If
                                Dim destDir As String = Path.GetDirectoryName(destPath)
                                If Not Directory.Exists(destDir) Then Directory.CreateDirectory(destDir)

                                entry.ExtractToFile(destPath, True)
                                ' The path is stored relative to the startup folder, for example
                                ' "system\l2.ini". UninstallAddon joins it back to the startup
                                ' folder and also matches it against filelist entries.
                                installedFiles.Add(Path.Combine(installFolder, normalizedEntry))
                            Next
                        End Using

                        ' Set only after every entry of this ZIP has been processed. A failure in
                        ' any later ZIP is then reported as a partial install rather than
                        ' triggering simulation.
                        installationStarted = True
                        Try
                            File.Delete(tempZip)
                        Catch
                        End Try
                        Log("ZIP " & zipFileName & " de carpeta " & folder & " instalado correctamente")
                    Catch ex As Exception
                        Log("Error descargando ZIP " & zipFileName & " de carpeta " & folder & ": " & ex.Message)
                        If File.Exists(tempZip) Then
                            Try
                                File.Delete(tempZip)
                            Catch
                            End Try
                        End If
                        ' Continuar con el siguiente archivo si falla este
                    End Try
                Next
            Next

            ' The bar is forced to 100% whether or not every ZIP succeeded. The checks that follow
            ' decide success.
            UpdateProgress(100)
            If Not installationStarted Then
                Throw New Exception("No se pudo descargar ni extraer ningún ZIP del complemento")
            End If

            ' Guardar lista de archivos instalados
            If installedFiles.Count > 0 Then
                SaveAddonFilesList(addon.Folder, installedFiles)
                Log("Lista de archivos instalados guardada para: " & addon.Folder)
            End If

            addon.IsInstalled = True
            ' This updates the in-memory set only. The file list written above is what
            ' LoadInstalledAddons reads on the next launch.
            installedAddons.Add(addon.Folder)
            SaveInstalledAddons()
            UpdateAddonButton(addon)
            pnlProgress.Visible = False
            MessageBox.Show("¡Complemento instalado correctamente!" & vbCrLf & vbCrLf &
                           "El complemento '" & addon.Name & "' ha sido instalado y está listo para usar.",
                           "Instalación Exitosa", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            pnlProgress.Visible = False
            Log("Error installing addon " & addon.Name & ": " & ex.Message)
            ' Si no se instaló nada aún, usar modo de simulación solo en modo de prueba
            If Not installationStarted AndAlso lblTestMode.Visible Then
                Log("Archivos del servidor no disponibles o error temprano, usando modo de simulación para: " & addon.Name)
                SimulateAddonInstallation(addon)
            ElseIf Not installationStarted Then
                ShowError("No se pudo instalar el complemento '" & addon.Name & "': " & ex.Message)
            Else
                ' Si ya se instalaron archivos parcialmente, mostrar el error
                ShowError("Hubo errores durante la instalación, pero se instalaron archivos parcialmente. Revisa el log de addons.")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Both paths are fully resolved before a case-insensitive prefix test. The base always gets
    ''' exactly one trailing separator. For example, "C:\Game" becomes "C:\Game\", so "C:\GameOld\x"
    ''' does not match, while "C:\Game\system\..\..\x" resolves to "C:\x" and is rejected.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal baseFolder As String, ByVal candidatePath As String) As Boolean
        Dim baseFull As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim candidateFull As String = Path.GetFullPath(candidatePath)
        Return candidateFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Returns True when the catalogue URL cannot be reached within 3 s. Any response that does not
    ''' raise counts as a live server.
    ''' </summary>
    Private Function IsTestEnvironment() As Boolean
        Try
            Dim request As WebRequest = WebRequest.Create(addonsListURL)
            request.Timeout = 3000
            Using response As WebResponse = request.GetResponse()
                ' Sin error, no es entorno de prueba
                Return False
            End Using
        Catch
            ' Error, es entorno de prueba
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Fakes an install for test mode. It runs 11 steps from 0 to 100% with a 200 ms sleep on the
    ''' UI thread each time, about 2.2 s in total. UpdateProgress pumps messages so the bar
    ''' repaints. No files and no version.ini entry are written, so the installed state lasts only
    ''' until the form is reopened.
    ''' </summary>
    Private Sub SimulateAddonInstallation(ByVal addon As AddonInfo)
        ' Simulación de instalación para modo de prueba
        For i As Integer = 0 To 10
            UpdateProgress(i * 10)
            Thread.Sleep(200)
        Next

        addon.IsInstalled = True
        installedAddons.Add(addon.Folder)
        SaveInstalledAddons()
        UpdateAddonButton(addon)
        pnlProgress.Visible = False
        MessageBox.Show("¡Complemento instalado correctamente!" & vbCrLf & vbCrLf &
                       "El complemento '" & addon.Name & "' ha sido instalado y está listo para usar.",
                       "Instalación Exitosa", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Three phases. Delete every file recorded for the addon. Drop its version.ini entry. Then
    ''' fetch the server's filelist.txt and re-download the original copies of the deleted paths.
    ''' Restore errors are logged but do not stop the uninstall. Only failures outside the restore
    ''' block reach the error dialog.
    ''' </summary>
    Private Sub UninstallAddon(ByVal addon As AddonInfo)
        Try
            ' Obtener lista de archivos instalados para este addon
            Dim installedFiles As String() = GetAddonFilesList(addon.Folder)
            ' With no recorded files there is nothing to delete or restore, so only the
            ' version.ini entry is removed, in the Else branch below.
            If installedFiles.Length > 0 Then
                ' Eliminar los archivos instalados
                For Each relativePath As String In installedFiles
                    ' Recorded paths are relative, for example "system\l2.ini", and are resolved
                    ' against the startup folder. A file that is already missing is skipped
                    ' silently.
                    Dim fullPath As String = Path.Combine(Application.StartupPath, relativePath)
                    Try
                        If File.Exists(fullPath) Then
                            File.Delete(fullPath)
                            Log("Archivo eliminado: " & relativePath)
                        End If
                    Catch ex As Exception
                        Log("Error eliminando archivo " & relativePath & ": " & ex.Message)
                    End Try
                Next

                ' The entry is removed before the restore is tried, so a failed restore does not
                ' leave the addon listed in version.ini.
                RemoveAddonFilesList(addon.Folder)

                ' Restaurar archivos originales desde filelist.txt
                Try
                    ' filelistBaseURL is used as given by SetBaseURL. It must end with "/" for
                    ' this URL and the "zips/" URLs below to be well formed.
                    Dim filelistUrl As String = filelistBaseURL & "filelist.txt"
                    Log("=== INICIANDO RESTAURACIÓN DE ARCHIVOS ORIGINALES ===")
                    Log("URL base del filelist (con idioma/servidor): " & filelistBaseURL)
                    Log("URL del filelist: " & filelistUrl)
                    Log("Archivos instalados del addon (" & installedFiles.Length & "): " & String.Join(", ", installedFiles))

                    ' Leer filelist.txt y obtener las rutas de los archivos
                    ' Guardar las rutas completas del filelist para poder hacer matching correcto
                    Dim filelistEntries As New List(Of String)
                    Using wc As New WebClient()
                        wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                        Using sr As New StreamReader(wc.OpenRead(filelistUrl))
                            While Not sr.EndOfStream
                                Dim line As String = sr.ReadLine()
                                If line IsNot Nothing Then
                                    line = line.Trim()
                                    If line.Length > 0 Then
                                        ' Soporta formato "md5<TAB>path" o "path" plano
                                        Dim parts As String() = line.Split(New String() {vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)
                                        Dim rutaParcial As String = If(parts.Length >= 2, parts(parts.Length - 1), line)
                                        filelistEntries.Add(rutaParcial) ' Guardar ruta completa sin procesar
                                    End If
                                End If
                            End While
                        End Using
                    End Using

                    Log("Archivos en filelist.txt: " & filelistEntries.Count)
                    ' Diagnostic logging only. It samples up to ten entries mentioning "dsetup" or
                    ' "l2ui", or otherwise the first five lines. It does not affect which files
                    ' are restored.
                    If filelistEntries.Count > 0 Then
                        Log("Ejemplos de rutas en filelist (primeras 10, buscando 'dsetup' o 'l2ui'):")
                        Dim count As Integer = 0
                        For Each entry As String In filelistEntries
                            If entry.ToLowerInvariant().Contains("dsetup") OrElse entry.ToLowerInvariant().Contains("l2ui") Then
                                Log("  - " & entry)
                                count += 1
                                If count >= 10 Then Exit For
                            End If
                        Next
                        If count = 0 Then
                            ' Si no hay dsetup o l2ui, mostrar las primeras 5 líneas
                            Log("No se encontraron 'dsetup' o 'l2ui' en filelist. Primeras 5 líneas:")
                            For i As Integer = 0 To Math.Min(4, filelistEntries.Count - 1)
                                Log("  - " & filelistEntries(i))
                            Next
                        End If
                    End If

                    ' Función para normalizar rutas (declarada aquí para usarse en Select)
                    Dim normalizarRuta As Func(Of String, String) = Function(p As String) As String
                                                                        If String.IsNullOrWhiteSpace(p) Then Return ""
                                                                        Dim normalized = p.Trim().Replace("/", "\").Replace("\\", "\")
                                                                        Return normalized.ToLowerInvariant()
                                                                    End Function

                    ' Crear HashSet de rutas a restaurar (NORMALIZADAS para que coincidan)
                    ' Normalizar ambas listas para que coincida el formato
                    Dim archivosARestaurar As HashSet(Of String) = New HashSet(Of String)(installedFiles.Select(normalizarRuta))

                    Log("=== RUTAS A RESTAURAR (normalizadas) ===")
                    For Each instalado In installedFiles
                        Log("  - Original: " & instalado & " -> Normalizada: " & normalizarRuta(instalado))
                    Next

                    ' Debug: Log de los archivos del filelist que contienen 'l2.ini'
                    Dim archivosConL2Ini As New List(Of String)
                    For Each fileEntry In filelistEntries
                        Dim normalized = fileEntry.Trim()
                        If normalized.ToLowerInvariant().Contains("l2.ini") Then
                            archivosConL2Ini.Add(normalized)
                        End If
                    Next
                    If archivosConL2Ini.Count > 0 Then
                        Log("Archivos en filelist que contienen 'l2.ini': " & String.Join(", ", archivosConL2Ini))
                    Else
                        Log("ADVERTENCIA: No se encontraron archivos con 'l2.ini' en el filelist")
                    End If

                    ' Construir URL y descargar cada archivo original
                    Dim originalesRestaurados As Integer = 0
                    Dim rutasRestauradas As New List(Of String) ' Para trackear qué rutas se restauraron
                    Dim noEncontrados As New List(Of String) ' Para trackear rutas que no se encontraron
                    ' First pass: exact path match. Each filelist path is normalised and has a
                    ' trailing ".zip" removed before lookup. For example, "System/L2.ini.zip"
                    ' becomes "system\l2.ini" and matches the recorded "system\l2.ini".
                    For Each fileEntry In filelistEntries
                        Dim rutaParcial As String = fileEntry.Trim()
                        If String.IsNullOrWhiteSpace(rutaParcial) Then Continue For ' Ignorar líneas vacías

                        ' Normalizar ruta del filelist
                        Dim rutaNormalizada As String = normalizarRuta(rutaParcial)
                        ' Remover .zip para comparar
                        Dim rutaSinZip = rutaNormalizada
                        If rutaSinZip.EndsWith(".zip") Then rutaSinZip = rutaSinZip.Substring(0, rutaSinZip.Length - 4)

                        ' Solo restaurar las rutas que están en archivos a restaurar
                        If archivosARestaurar.Contains(rutaSinZip) Then
                            rutasRestauradas.Add(rutaParcial)
                            Log("✓ COINCIDENCIA ENCONTRADA: " & rutaParcial & " (normalizada: " & rutaSinZip & ")")

                            Try
                                Dim rutaParcialRelativaZip As String = rutaParcial.Replace("\", "/")
                                Dim nombreArchivoOriginal = Path.GetFileName(rutaParcial)
                                ' Two download locations are tried. URL 1 keeps the full relative
                                ' path and URL 2 uses only the file name. For example,
                                ' "system\l2.ini" gives "<base>zips/system/l2.ini.zip" and then
                                ' "<base>zips/l2.ini.zip".
                                Dim urlOriginal As String = filelistBaseURL & "zips/" & rutaParcialRelativaZip & ".zip"
                                Dim urlOriginalRelativa As String = filelistBaseURL & "zips/" & nombreArchivoOriginal & ".zip"
                                Log("Archivo encontrado en filelist: " & rutaParcial)
                                Log("Intentando URL 1 (ruta completa): " & urlOriginal)
                                ' Downloads go to "UpdateTemp\<name>.tmp" under the game folder.
                                ' The whole directory is removed recursively after both passes.
                                Dim tempZip As String = Path.Combine(Application.StartupPath, "UpdateTemp", Path.GetFileName(rutaParcial) & ".tmp")
                                Dim tempDir As String = Path.Combine(Application.StartupPath, "UpdateTemp")
                                If Not Directory.Exists(tempDir) Then Directory.CreateDirectory(tempDir)

                                Dim descargadoExitosamente As Boolean = False
                                Try
                                    Using wc As New WebClient()
                                        wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                                        wc.DownloadFile(urlOriginal, tempZip)
                                    End Using
                                    Dim tempFileInfo As New FileInfo(tempZip)
                                    If tempFileInfo.Length = 0 Then
                                        Throw New Exception("El archivo descargado está vacío")
                                    End If
                                    descargadoExitosamente = True
                                    Log("✓ Descargado desde URL 1 (ruta completa)")
                                Catch ex1 As Exception
                                    Log("URL 1 falló (" & ex1.Message & "), intentando URL 2 (solo nombre): " & urlOriginalRelativa)
                                    Try
                                        Using wc As New WebClient()
                                            wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                                            wc.DownloadFile(urlOriginalRelativa, tempZip)
                                        End Using
                                        Dim tempFileInfo As New FileInfo(tempZip)
                                        If tempFileInfo.Length = 0 Then
                                            Throw New Exception("El archivo descargado está vacío")
                                        End If
                                        descargadoExitosamente = True
                                        urlOriginal = urlOriginalRelativa ' Actualizar para mensajes de error posteriores
                                        Log("✓ Descargado desde URL 2 (solo nombre)")
                                    Catch ex2 As Exception
                                        Throw New Exception("Ambas URLs fallaron. URL 1: " & ex1.Message & " | URL 2: " & ex2.Message)
                                    End Try
                                End Try

                                If Not descargadoExitosamente Then
                                    Throw New Exception("No se pudo descargar el archivo desde ninguna URL")
                                End If

                                ' Asegurar que el directorio de destino existe
                                Dim directorioDestino As String = Path.Combine(Application.StartupPath, Path.GetDirectoryName(rutaParcial))
                                If Not Directory.Exists(directorioDestino) Then
                                    Directory.CreateDirectory(directorioDestino)
                                End If

                                ' Extraer sobrescribiendo lo que ya exista en la carpeta del juego
                                Using zipOriginal As ZipArchive = ZipFile.OpenRead(tempZip)
                                    ' Destinations come from each entry's own FullName relative to
                                    ' the startup folder, not from the filelist path. The
                                    ' archive's internal layout therefore decides where the
                                    ' original lands. Directory entries and entries resolving
                                    ' outside the game folder are skipped, and existing files are
                                    ' overwritten.
                                    For Each entrada As ZipArchiveEntry In zipOriginal.Entries
                                        Dim destino As String = Path.Combine(Application.StartupPath, entrada.FullName)
                                        If String.IsNullOrEmpty(entrada.Name) OrElse Not IsPathInsideFolder(Application.StartupPath, destino) Then Continue For
                                        Directory.CreateDirectory(Path.GetDirectoryName(destino))
                                        entrada.ExtractToFile(destino, True)
                                    Next
                                End Using

                                Try
                                    File.Delete(tempZip)
                                Catch
                                End Try

                                ' Counts only restores that got through download and extraction.
                                ' The summary compares it with the number of matched filelist
                                ' entries.
                                originalesRestaurados += 1
                                Log("✓ Restaurado archivo original: " & rutaParcial)
                            Catch ex As Exception
                                Log("✗ Error restaurando archivo original " & rutaParcial & ": " & ex.Message)
                            End Try
                        End If
                    Next

                    ' Después del loop principal, buscar archivos que no tienen coincidencia exacta
                    ' Probablemente porque están comprimidos y con diferente ruta de ZIP
                    For Each rutaInstalada In archivosARestaurar
                        Dim encontrada = False

                        ' Buscar directamente en rutasRestauradas
                        Dim rutasRestauradasSet As New HashSet(Of String)(rutasRestauradas.Select(Function(r)
                                                                                                     Dim normalizada = normalizarRuta(r)
                                                                                                     If normalizada.EndsWith(".zip") Then normalizada = normalizada.Substring(0, normalizada.Length - 4)
                                                                                                     Return normalizada
                                                                                                 End Function))
                        If rutasRestauradasSet.Contains(rutaInstalada) Then
                            encontrada = True
                        Else
                            ' Buscar en filelist por nombre de archivo (sin importar ruta completa)
                            Dim nombreArchivo = Path.GetFileName(rutaInstalada).ToLowerInvariant()
                            For Each fileEntry In filelistEntries
                                Dim rutaParcial As String = fileEntry.Trim()
                                If String.IsNullOrWhiteSpace(rutaParcial) Then Continue For

                                Dim rutaNormalizada As String = normalizarRuta(rutaParcial)
                                ' Remover .zip para comparar
                                Dim rutaSinZip = rutaNormalizada
                                If rutaSinZip.EndsWith(".zip") Then rutaSinZip = rutaSinZip.Substring(0, rutaSinZip.Length - 4)
                                Dim nombreRestauradoFilelist = Path.GetFileName(rutaSinZip).ToLowerInvariant()

                                If String.Equals(nombreArchivo, nombreRestauradoFilelist, StringComparison.OrdinalIgnoreCase) Then
                                    ' Verificar que no lo hayamos restaurado ya
                                    If Not rutasRestauradas.Contains(rutaParcial) Then
                                        ' Restaurarlo por nombre de archivo
                                        rutasRestauradas.Add(rutaParcial)
                                        Log("✓ COINCIDENCIA ENCONTRADA (por nombre): " & rutaParcial & " para restaurar " & rutaInstalada)
                                        encontrada = True

                                        Try
                                            Dim rutaParcialRelativaZip As String = rutaParcial.Replace("\", "/")
                                            ' Para construir urlOriginalRelativa, usar la misma lógica: extraer solo el nombre del archivo
                                            Dim nombreArchivoOriginal = Path.GetFileName(rutaParcial)
                                            Dim urlOriginal As String = filelistBaseURL & "zips/" & rutaParcialRelativaZip & ".zip"
                                            Dim urlOriginalRelativa As String = filelistBaseURL & "zips/" & nombreArchivoOriginal & ".zip"
                                            Log("Archivo encontrado en filelist (búsqueda por nombre): " & rutaParcial)
                                            Log("Intentando URL 1 (ruta completa): " & urlOriginal)
                                            Dim tempZip As String = Path.Combine(Application.StartupPath, "UpdateTemp", Path.GetFileName(rutaParcial) & ".tmp")
                                            Dim tempDir As String = Path.Combine(Application.StartupPath, "UpdateTemp")
                                            If Not Directory.Exists(tempDir) Then Directory.CreateDirectory(tempDir)

                                            Dim descargadoExitosamente As Boolean = False
                                            Try
                                                Using wc As New WebClient()
                                                    wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                                                    wc.DownloadFile(urlOriginal, tempZip)
                                                End Using
                                                Dim tempFileInfo As New FileInfo(tempZip)
                                                If tempFileInfo.Length = 0 Then
                                                    Throw New Exception("El archivo descargado está vacío")
                                                End If
                                                descargadoExitosamente = True
                                                Log("✓ Descargado desde URL 1 (ruta completa)")
                                            Catch ex1 As Exception
                                                Log("URL 1 falló (" & ex1.Message & "), intentando URL 2 (solo nombre): " & urlOriginalRelativa)
                                                Try
                                                    Using wc As New WebClient()
                                                        wc.Headers.Add("User-Agent", "SolsaNor-Launcher/2.1 (Windows NT; .NET Framework)")
                                                        wc.DownloadFile(urlOriginalRelativa, tempZip)
                                                    End Using
                                                    Dim tempFileInfo As New FileInfo(tempZip)
                                                    If tempFileInfo.Length = 0 Then
                                                        Throw New Exception("El archivo descargado está vacío")
                                                    End If
                                                    descargadoExitosamente = True
                                                    urlOriginal = urlOriginalRelativa ' Actualizar para mensajes de error posteriores
                                                    Log("✓ Descargado desde URL 2 (solo nombre)")
                                                Catch ex2 As Exception
                                                    Throw New Exception("Ambas URLs fallaron. URL 1: " & ex1.Message & " | URL 2: " & ex2.Message)
                                                End Try
                                            End Try

                                            If Not descargadoExitosamente Then
                                                Throw New Exception("No se pudo descargar el archivo desde ninguna URL")
                                            End If

                                            ' Asegurar que el directorio de destino existe
                                            Dim directorioDestino As String = Path.Combine(Application.StartupPath, Path.GetDirectoryName(rutaInstalada))
                                            If Not Directory.Exists(directorioDestino) Then
                                                Directory.CreateDirectory(directorioDestino)
                                            End If

                                            ' Unlike the first pass, this extracts the whole
                                            ' archive without overwriting. If any target file
                                            ' already exists it throws, and the catch below logs
                                            ' the failure for this path.
                                            ZipFile.ExtractToDirectory(tempZip, Application.StartupPath)
                                            ' Verificar que el archivo se extrajo en la ubicación correcta
                                            ' El ZIP puede tener la ruta con o sin "system\" como prefijo
                                            Dim rutaDestinoCompleta As String = Path.Combine(Application.StartupPath, rutaInstalada)
                                            Dim directorioPadre As String = Path.GetDirectoryName(rutaDestinoCompleta)

                                            ' Crear el directorio si no existe
                                            If Not Directory.Exists(directorioPadre) Then
                                                Directory.CreateDirectory(directorioPadre)
                                            End If

                                            ' Verificar si el archivo extraído está en la ubicación esperada
                                            Dim archivoExtraido As String = Path.Combine(Application.StartupPath, rutaSinZip)
                                            Dim nombreArchivoDestino As String = Path.GetFileName(rutaInstalada)

                                            ' Si no está, buscarlo en la carpeta system
                                            If Not File.Exists(archivoExtraido) Then
                                                Dim systemDir As String = Path.Combine(Application.StartupPath, "system")
                                                If Directory.Exists(systemDir) Then
                                                    Dim encontradosEnSystem As String() = Directory.GetFiles(systemDir, nombreArchivoDestino, SearchOption.TopDirectoryOnly)
                                                    If encontradosEnSystem.Length > 0 Then
                                                        archivoExtraido = encontradosEnSystem(0)
                                                        Log("Archivo encontrado en: " & archivoExtraido)
                                                    End If
                                                End If
                                            End If

                                            ' Mover el archivo a la ubicación correcta si está en otro lugar
                                            If File.Exists(archivoExtraido) AndAlso Not String.Equals(archivoExtraido, rutaDestinoCompleta, StringComparison.OrdinalIgnoreCase) Then
                                                If File.Exists(rutaDestinoCompleta) Then
                                                    File.Delete(rutaDestinoCompleta)
                                                End If
                                                File.Move(archivoExtraido, rutaDestinoCompleta)
                                                Log("Archivo movido de " & archivoExtraido & " a " & rutaInstalada)
                                            ElseIf File.Exists(archivoExtraido) AndAlso String.Equals(archivoExtraido, rutaDestinoCompleta, StringComparison.OrdinalIgnoreCase) Then
                                                Log("Archivo ya está en la ubicación correcta: " & rutaInstalada)
                                            Else
                                                Log("ADVERTENCIA: No se encontró el archivo extraído. Buscando: " & nombreArchivoDestino)
                                            End If

                                            Try
                                                File.Delete(tempZip)
                                            Catch
                                            End Try

                                            originalesRestaurados += 1
                                            Log("✓ Restaurado archivo original: " & rutaInstalada & " (desde " & rutaParcial & ")")
                                        Catch ex As Exception
                                            Log("✗ Error restaurando archivo original " & rutaInstalada & " (desde " & rutaParcial & "): " & ex.Message)
                                        End Try

                                        ' Ends the filelist search for this recorded path after
                                        ' the first name match, even if its restore failed.
                                        Exit For ' Ya lo restauramos, no buscar más
                                    End If
                                End If
                            Next
                        End If

                        ' Only recorded paths that neither pass could match are reported as
                        ' missing from the filelist. Failed downloads are reported separately by
                        ' the counters.
                        If Not encontrada Then
                            noEncontrados.Add(rutaInstalada)
                        End If
                    Next

                    Log("=== RESUMEN DE RESTAURACIÓN ===")
                    Log("Archivos encontrados en filelist: " & rutasRestauradas.Count & " de " & archivosARestaurar.Count)
                    Log("Archivos restaurados exitosamente: " & originalesRestaurados & " de " & rutasRestauradas.Count)

                    ' Reportar rutas que no se encontraron en el filelist
                    If noEncontrados.Count > 0 Then
                        Log("ADVERTENCIA: " & noEncontrados.Count & " archivo(s) NO se encontraron en el filelist:")
                        For Each rutaNoEncontrada In noEncontrados
                            Log("  - NO ENCONTRADO: " & rutaNoEncontrada)
                        Next
                    End If

                    ' Limpiar archivos temporales
                    Try
                        ' The temp directory is removed recursively. Errors are ignored, for
                        ' example when a file inside it is still locked.
                        Directory.Delete(Path.Combine(Application.StartupPath, "UpdateTemp"), True)
                    Catch
                    End Try

                Catch ex As Exception
                    ' Any failure, such as filelist.txt being unreachable, ends the restore here.
                    ' The addon is still marked uninstalled below because its files were already
                    ' deleted.
                    Log("No se pudo restaurar archivos originales desde filelist: " & ex.Message)
                    Log("Detalle del error: " & ex.ToString())
                    ' Continuar con la desinstalación aunque falle la restauración
                End Try
            Else
                ' Si no hay archivos registrados, al menos remover la entrada del addon
                RemoveAddonFilesList(addon.Folder)
            End If

            ' The state is reset whatever the restore outcome. After this the button offers
            ' "Instalar" again.
            addon.IsInstalled = False
            installedAddons.Remove(addon.Folder)
            SaveInstalledAddons()
            UpdateAddonButton(addon)
            ' Mostrar mensaje de éxito discreto
            MessageBox.Show("Complemento desinstalado correctamente.",
                           "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Log("Error uninstalling addon " & addon.Name & ": " & ex.Message)
            ShowError("Error al desinstalar el complemento: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the two button states built in CreateAddonPanel: text, background and hover and
    ''' press colours. ForeColor is left alone because both states use white.
    ''' </summary>
    Private Sub UpdateAddonButton(ByVal addon As AddonInfo)
        If addon.IsInstalled Then
            addon.InstallButton.Text = "Desinstalar"
            addon.InstallButton.BackColor = C_Danger
            addon.InstallButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(220, 80, 80)
            addon.InstallButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(180, 40, 40)
        Else
            addon.InstallButton.Text = "Instalar"
            addon.InstallButton.BackColor = C_Primary
            addon.InstallButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(120, 102, 255)
            addon.InstallButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(88, 70, 235)
        End If
    End Sub

    ''' <summary>
    ''' Resizes the fill and updates the text. A call from another thread is sent to the UI thread
    ''' with Invoke, which waits for it to finish. For example, a 820 px track at 62% gives
    ''' 820*62/100 = 508.4, which CInt turns into a 508 px fill.
    ''' </summary>
    Private Sub UpdateProgress(ByVal percentage As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() UpdateProgress(percentage)))
        Else
            progFill.Width = CInt(progBar.Width * percentage / 100)
            lblProgressText.Text = percentage & "%"
            ' The UI thread is usually busy with a blocking loop when this runs, so messages are
            ' pumped to get the new width painted.
            Application.DoEvents()
        End If
    End Sub

    Private Sub ShowError(ByVal message As String)
        MessageBox.Show(message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Appends one line to "addons.log" under LocalApplicationData\AutoUpdater. Each line carries
    ''' only the time of day, with no date. Every error is swallowed, so a failed log write never
    ''' interrupts an install or uninstall.
    ''' </summary>
    Private Sub Log(ByVal message As String)
        Try
            Dim logFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "AutoUpdater")
            If Not Directory.Exists(logFolder) Then Directory.CreateDirectory(logFolder)
            Dim logFile As String = Path.Combine(logFolder, "addons.log")
            Dim logEntry As String = "[" & DateTime.Now.ToString("HH:mm:ss") & "] " & message
            File.AppendAllText(logFile, logEntry & vbCrLf)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A read-modify-write of version.ini. It parses the existing [Addons] block into a
    ''' name-to-files map, migrates addons.txt once if that map is empty, replaces this addon's
    ''' entry, and then rewrites the file. The new block goes where the old one stood, right before
    ''' the first system section that follows it, or at the end of the file. All other lines are
    ''' copied unchanged.
    ''' </summary>
    Private Sub SaveAddonFilesList(ByVal addonFolder As String, ByVal files As List(Of String))
        Try
            Dim iniPath As String = Path.Combine(Application.StartupPath, "version.ini")
            Dim addonsSection As New Dictionary(Of String, List(Of String))

            ' Leer versión existente y extraer sección [Addons] si existe
            If File.Exists(iniPath) Then
                Dim existingLines As String() = File.ReadAllLines(iniPath)
                Dim inAddonsSection As Boolean = False
                Dim currentAddon As String = ""
                For Each line In existingLines
                    Dim trimmedLine = line.Trim()
                    If trimmedLine.StartsWith("[Addons]") Then
                        inAddonsSection = True
                    ElseIf trimmedLine.StartsWith("[") AndAlso (Not inAddonsSection OrElse systemSections.Contains(trimmedLine.Trim("["c, "]"c))) Then
                        inAddonsSection = False
                        currentAddon = ""
                    ElseIf inAddonsSection Then
                        ' Leer lineas dentro de Addons
                        If trimmedLine.StartsWith("[") AndAlso trimmedLine.EndsWith("]") Then
                            currentAddon = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                            If Not addonsSection.ContainsKey(currentAddon) Then
                                addonsSection(currentAddon) = New List(Of String)
                            End If
                        ElseIf Not String.IsNullOrEmpty(currentAddon) AndAlso Not String.IsNullOrWhiteSpace(trimmedLine) Then
                            addonsSection(currentAddon).Add(trimmedLine)
                        End If
                    End If
                Next
            End If

            ' Migrar de addons.txt si existe
            Dim addonsPath As String = Path.Combine(Application.StartupPath, "addons.txt")
            ' Migration runs only when version.ini gave no addon data. The file is deleted after
            ' reading, so this happens at most once.
            If File.Exists(addonsPath) AndAlso addonsSection.Count = 0 Then
                Try
                    Dim addonsLines As String() = File.ReadAllLines(addonsPath)
                    Dim currentAddon As String = ""
                    For Each line As String In addonsLines
                        Dim trimmedLine = line.Trim()
                        If String.IsNullOrWhiteSpace(trimmedLine) Then Continue For

                        If trimmedLine.StartsWith("[") AndAlso trimmedLine.EndsWith("]") Then
                            currentAddon = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                            If Not addonsSection.ContainsKey(currentAddon) Then
                                addonsSection(currentAddon) = New List(Of String)()
                            End If
                        ElseIf Not String.IsNullOrEmpty(currentAddon) Then
                            addonsSection(currentAddon).Add(trimmedLine)
                        End If
                    Next
                    File.Delete(addonsPath)
                    Log("Migrado addons.txt a version.ini")
                Catch ex As Exception
                    Log("Error migrando addons.txt: " & ex.Message)
                End Try
            End If

            ' Actualizar con el addon actual
            addonsSection(addonFolder) = files

            ' Escribir de vuelta
            Dim newLines As New List(Of String)
            ' The map now holds the given list for addonFolder, replacing any earlier entry with
            ' the same key. Keys are case-sensitive, so a differently cased name is stored as a
            ' separate entry.
            Dim inSection As Boolean = False
            Dim addonsSectionWritten As Boolean = False

            If File.Exists(iniPath) Then
                Dim existingLines As String() = File.ReadAllLines(iniPath)
                For Each line In existingLines
                    Dim trimmedLine = line.Trim()
                    ' Lines of the old block, including nested headers and blank lines, are
                    ' dropped. They are only regenerated from the map.
                    If trimmedLine.StartsWith("[Addons]") Then
                        inSection = True
                    ElseIf inSection AndAlso trimmedLine.StartsWith("[") AndAlso systemSections.Contains(trimmedLine.Trim("["c, "]"c)) Then
                        inSection = False
                        ' The regenerated block is written just before the system header that
                        ' closes the old one. Each addon is written as "[name]", its files, then a
                        ' blank line.
                        If Not addonsSectionWritten Then
                            newLines.Add("[Addons]")
                            For Each kvp In addonsSection
                                newLines.Add("[" & kvp.Key & "]")
                                newLines.AddRange(kvp.Value)
                                newLines.Add("")
                            Next
                            addonsSectionWritten = True
                        End If
                        newLines.Add(line)
                    ElseIf Not inSection Then
                        newLines.Add(line)
                    End If
                Next
            End If

            ' Reached when version.ini did not exist, had no [Addons], or had no system section
            ' after it. The block is appended after a blank separator line if the file's last line
            ' has text.
            If Not addonsSectionWritten Then
                If newLines.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(newLines(newLines.Count - 1)) Then newLines.Add("")
                newLines.Add("[Addons]")
                For Each kvp In addonsSection
                    newLines.Add("[" & kvp.Key & "]")
                    newLines.AddRange(kvp.Value)
                    newLines.Add("")
                Next
            End If

            File.WriteAllLines(iniPath, newLines.ToArray())
            Log("Sección [Addons] en version.ini actualizada con addon: " & addonFolder)

        Catch ex As Exception
            Log("Error guardando lista de archivos en version.ini: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the recorded relative file paths for one addon, or an empty array on any error.
    ''' version.ini wins whenever it exists; addons.txt is read only when there is no version.ini at
    ''' all. Section names are compared with "=", which follows the project's Option Compare
    ''' setting.
    ''' </summary>
    Private Function GetAddonFilesList(ByVal addonFolder As String) As String()
        Try
            Dim iniPath As String = Path.Combine(Application.StartupPath, "version.ini")
            If Not File.Exists(iniPath) Then
                ' Fallback a addons.txt si no existe version.ini
                Dim addonsPath As String = Path.Combine(Application.StartupPath, "addons.txt")
                If File.Exists(addonsPath) Then
                    Try
                        Dim lines As String() = File.ReadAllLines(addonsPath)
                        Dim files As New List(Of String)
                        Dim inAddonSection As Boolean = False
                        For Each line As String In lines
                            Dim trimmedLine As String = line.Trim()
                            If String.IsNullOrWhiteSpace(trimmedLine) Then Continue For

                            If trimmedLine.StartsWith("[") AndAlso trimmedLine.EndsWith("]") Then
                                Dim section As String = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                                inAddonSection = (section = addonFolder)
                            ElseIf inAddonSection Then
                                files.Add(trimmedLine)
                            End If
                        Next
                        Return files.ToArray()
                    Catch
                        Return New String() {}
                    End Try
                Else
                    Return New String() {}
                End If
            End If

            Dim iniLines As String() = File.ReadAllLines(iniPath)
            Dim iniFiles As New List(Of String)
            Dim inAddonsSection As Boolean = False
            Dim inCurrentAddon As Boolean = False

            For Each line As String In iniLines
                Dim trimmedLine As String = line.Trim()

                If trimmedLine.StartsWith("[Addons]") Then
                    inAddonsSection = True
                ElseIf trimmedLine.StartsWith("[") Then
                    If inAddonsSection Then
                        Dim sectionName As String = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                        inCurrentAddon = (sectionName = addonFolder)
                    Else
                        inAddonsSection = False
                        inCurrentAddon = False
                    End If
                ElseIf inAddonsSection AndAlso inCurrentAddon Then
                    If Not String.IsNullOrWhiteSpace(trimmedLine) Then
                        iniFiles.Add(trimmedLine)
                    End If
                End If
            Next

            Return iniFiles.ToArray()

        Catch ex As Exception
            Log("Error leyendo lista de archivos desde version.ini: " & ex.Message)
            Return New String() {}
        End Try
    End Function

    ''' <summary>
    ''' Rewrites version.ini without the target addon's header and its lines. The match ignores
    ''' case. A system header ends the skipping. If no addon header is left afterwards, the [Addons]
    ''' header and the blank lines right after it are removed too. A missing version.ini is a no-op.
    ''' </summary>
    Private Sub RemoveAddonFilesList(ByVal addonFolder As String)
        Try
            Dim iniPath As String = Path.Combine(Application.StartupPath, "version.ini")
            If Not File.Exists(iniPath) Then Return

            Dim lines As String() = File.ReadAllLines(iniPath)
            Dim newLines As New List(Of String)
            Dim inAddonsSection As Boolean = False
            Dim currentSection As String = ""
            Dim skipCurrentAddon As Boolean = False

            For Each line As String In lines
                Dim trimmedLine As String = line.Trim()

                If trimmedLine.StartsWith("[Addons]") Then
                    inAddonsSection = True
                    newLines.Add(line)
                    currentSection = ""
                    skipCurrentAddon = False
                ElseIf trimmedLine.StartsWith("[") Then
                    Dim sectionName = trimmedLine.Substring(1, trimmedLine.Length - 2).Trim()
                    If inAddonsSection Then
                        If systemSections.Contains(sectionName) Then
                            inAddonsSection = False
                            currentSection = ""
                            skipCurrentAddon = False
                            newLines.Add(line)
                        Else
                            currentSection = sectionName
                            ' The header match ignores case here, unlike the "=" test in
                            ' GetAddonFilesList.
                            skipCurrentAddon = String.Equals(currentSection, addonFolder, StringComparison.OrdinalIgnoreCase)
                            If Not skipCurrentAddon Then
                                newLines.Add(line)
                            End If
                        End If
                    Else
                        newLines.Add(line)
                    End If
                ElseIf inAddonsSection AndAlso skipCurrentAddon Then
                    ' Skip
                    Continue For
                Else
                    newLines.Add(line)
                End If
            Next

            ' This only runs when the file ended while still inside the [Addons] block.
            If inAddonsSection Then
                ' Verificar si quedan addons en la sección [Addons]
                Dim hasAddons As Boolean = False
                ' The backward scan counts any remaining bracketed line that is neither [Addons]
                ' nor a system name. A non-system section placed before [Addons] also counts, and
                ' then the header is kept.
                For idx As Integer = newLines.Count - 1 To 0 Step -1
                    Dim potentialLine As String = newLines(idx).Trim()
                    If potentialLine.StartsWith("[") AndAlso Not potentialLine.Equals("[Addons]") Then
                        Dim potentialSection As String = potentialLine.Substring(1, potentialLine.Length - 2).Trim()
                        If Not systemSections.Contains(potentialSection) Then
                            hasAddons = True
                            Exit For
                        End If
                    End If
                Next

                ' Si ya no quedan addons, eliminar el encabezado [Addons] y las líneas vacías que lo siguen
                If Not hasAddons Then
                    ' Removes the last "[Addons]" line and the blank lines right after it. For
                    ' example, "[Addons]", "", "" at the end of the file disappears completely.
                    For j As Integer = newLines.Count - 1 To 0 Step -1
                        If newLines(j).Trim().Equals("[Addons]") Then
                            newLines.RemoveAt(j)
                            While j < newLines.Count AndAlso String.IsNullOrWhiteSpace(newLines(j))
                                newLines.RemoveAt(j)
                            End While
                            Exit For
                        End If
                    Next
                End If
            End If

            File.WriteAllLines(iniPath, newLines.ToArray())
            Log("Entrada del addon eliminada de version.ini: " & addonFolder)
        Catch ex As Exception
            Log("Error eliminando entrada del addon en version.ini: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Busca si existe una carpeta con nombre similar a folderName (case-insensitive).
    ''' Retorna el nombre exacto de la carpeta encontrada, o cadena vacía si no existe.
    ''' </summary>
    Private Function FindExistingFolder(ByVal folderName As String) As String
        Try
            ' Only direct children of the startup folder are compared. The first name equal to
            ' folderName, ignoring case, is returned with its on-disk casing.
            Dim startupPath As String = Application.StartupPath
            If Not Directory.Exists(startupPath) Then Return ""

            Dim foldersInDirectory() As String = Directory.GetDirectories(startupPath)
            For Each folderPath As String In foldersInDirectory
                Dim dirName As String = Path.GetFileName(folderPath)
                If String.Equals(dirName, folderName, StringComparison.OrdinalIgnoreCase) Then
                    Return dirName
                End If
            Next

            Return ""
        Catch ex As Exception
            Log("Error buscando carpeta existente para " & folderName & ": " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Looks the image up by key in the project resources. A missing key or a non-image object
    ''' leaves the picture box as it was, and errors are swallowed.
    ''' </summary>
    Private Sub LoadAssetInto(ByVal pb As PictureBox, ByVal resKey As String)
        Try
            Dim img As Image = TryCast(My.Resources.ResourceManager.GetObject(resKey), Image)
            If img IsNot Nothing Then pb.Image = img
        Catch
        End Try
    End Sub

    ' Drag
    Private Sub StartDrag(sender As Object, e As MouseEventArgs)
        ' Stores the cursor's offset from the form's corner. For example, a cursor at (500,300)
        ' with the form at (400,250) gives an offset of (100,50).
        If e.Button = MouseButtons.Left Then
            dragging = True
            dragX = Cursor.Position.X - Me.Left
            dragY = Cursor.Position.Y - Me.Top
        End If
    End Sub

    ''' <summary>
    ''' Keeps that offset while the button is held. With the offset (100,50), moving the cursor to
    ''' (600,320) places the form at (500,270).
    ''' </summary>
    Private Sub DoDrag(sender As Object, e As MouseEventArgs)
        If dragging Then
            Me.Left = Cursor.Position.X - dragX
            Me.Top = Cursor.Position.Y - dragY
        End If
    End Sub

    ''' <summary>
    ''' Any mouse-up on the header ends the drag, whichever button is released.
    ''' </summary>
    Private Sub EndDrag(sender As Object, e As MouseEventArgs)
        dragging = False
    End Sub


End Class
