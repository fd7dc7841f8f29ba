' Punto de entrada: abre el gestor de complementos o la actualización del actualizador
' según los argumentos de la línea de comandos.
Module Program

    <STAThread()>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        If args.Length >= 2 AndAlso args(0) = "addons" Then
            ' addons <url base del filelist> [idioma] [url base de addons]
            Dim frm As New frmAddons()
            frm.SetBaseURL(args(1), If(args.Length > 2, args(2), "ES"), If(args.Length > 3, args(3), ""))
            Application.Run(frm)
        ElseIf args.Length >= 3 AndAlso args(0) = "updater" Then
            ' updater <url del zip> <nueva versión> [idioma]
            Dim frm As New frmUpdaterUpdate(args(1), Application.StartupPath, IO.Path.GetFileName(Application.ExecutablePath), CInt(args(2)), If(args.Length > 3, args(3), "ES"))
            AddHandler frm.Shown, Sub() frm.StartUpdate()
            Application.Run(frm)
        Else
            MessageBox.Show("Uso:" & vbCrLf &
                            "  AutoUpdater.exe addons <url filelist> [idioma] [url addons]" & vbCrLf &
                            "  AutoUpdater.exe updater <url zip> <versión> [idioma]",
                            "AutoUpdater", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Module
