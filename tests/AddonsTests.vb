Imports System.Reflection

''' <summary>
''' Each test here opens frmAddons on the server URL from the shared fixture and checks the game
''' folder, version.ini and the message boxes that PruebaJuego's timer closes and records.
''' </summary>
Public Class AddonsTests
    Inherits PruebaJuego

    Public Sub New(ByVal srv As Servidor)
        MyBase.New(srv)
    End Sub

    <Fact>
    Public Sub A1_ListaLosComplementosDelServidor()
        ' A version.ini that only lists [sound_pack] under [Addons] is enough for Pack de Sonidos
        ' to count as installed, so its button reads Desinstalar while Interfaz HD still reads
        ' Instalar.
        File.WriteAllLines(Ruta("version.ini"), {"[Addons]", "[sound_pack]"})
        Dim frm As frmAddons = Abrir()

        ' La línea # y la de menos de tres campos no cuentan
        Assert.Equal({"Interfaz HD", "Pack de Sonidos", "Mapas"}, Nombres(frm))
        Assert.Equal("Instalar", Boton(frm, "Interfaz HD").Text)
        Assert.Equal("Desinstalar", Boton(frm, "Pack de Sonidos").Text)
        ' The first PictureBox in the add-on's panel must already hold an image once the form has
        ' been shown.
        Assert.NotNull(Boton(frm, "Interfaz HD").Parent.Controls.OfType(Of PictureBox)().First().Image)
        Assert.False(Todos(frm).Single(Function(c) c.Text = "Modo de Prueba").Visible)
    End Sub

    <Fact>
    Public Sub A2_SinServidorMuestraLosEjemplosEnModoDePrueba()
        ' Nothing listens on loopback port 1, so the filelist download fails and the form falls
        ' back to its sample list.
        Dim frm As frmAddons = Abrir("http://127.0.0.1:1/ES/")

        ' Four entries, against the three real ones the server lists.
        Assert.Equal(4, Nombres(frm).Length)
        Assert.True(Todos(frm).Single(Function(c) c.Text = "Modo de Prueba").Visible)
    End Sub

    <Fact>
    Public Sub A3_InstalaLosZipsEnLasCarpetasDelJuego()
        ' Whether a UI folder exists can only be told apart from this ui folder on a
        ' case-sensitive file system, which the later assertion relies on.
        Directory.CreateDirectory(Ruta("ui"))
        Dim frm As frmAddons = Abrir()
        Dim instalar As Button = Boton(frm, "Interfaz HD")

        ' The assertions that follow expect the install and its message box to be finished when
        ' PerformClick returns; the box is closed by the fixture's timer during its modal loop.
        instalar.PerformClick()

        ' system/ por el listado de la carpeta, UI/UI.zip por nombre, en la carpeta "ui" existente
        Assert.Equal("[Interfaz]" & vbCrLf & "HD=1" & vbCrLf, File.ReadAllText(Ruta("system/l2.ini")))
        Assert.True(File.Exists(Ruta("ui/Interface.xdat")))
        Assert.False(Directory.Exists(Ruta("UI")))
        ' Ni la entrada con "addons" ni la que sale de la carpeta del juego
        Assert.False(File.Exists(Ruta("system/addons/leeme.txt")))
        ' The constructor deletes this file first, so its absence means the zip entry that climbs
        ' out of the game folder was not written.
        Assert.False(File.Exists(Ruta("../fuera.txt")))
        ' Installed paths are stored with backslashes, so they are normalized before comparing;
        ' the trailing empty string is the blank line after the section.
        Assert.Equal({"[Addons]", "[hd_ui]", "system/l2.ini", "ui/Interface.xdat", ""}, Ini().Select(Function(l) l.Replace("\", "/")))
        Assert.Equal("Desinstalar", instalar.Text)
        Assert.StartsWith("Instalación Exitosa: ¡Complemento instalado correctamente!", Mensajes.Single())
    End Sub

    <Fact>
    Public Sub A4_DesinstalaYRestauraLosOriginales()
        Directory.CreateDirectory(Ruta("system"))
        Directory.CreateDirectory(Ruta("ui"))
        File.WriteAllText(Ruta("system/l2.ini"), "HD=1")
        File.WriteAllText(Ruta("ui/Interface.xdat"), "HD")
        ' This state is what the install in A3 would leave, plus an unrelated [Game] section.
        File.WriteAllLines(Ruta("version.ini"), {"[Game]", "Version=3", "", "[Addons]", "[hd_ui]", "system\l2.ini", "ui\Interface.xdat", ""})
        Dim frm As frmAddons = Abrir()
        Dim desinstalar As Button = Boton(frm, "Interfaz HD")

        desinstalar.PerformClick()

        Assert.False(File.Exists(Ruta("ui/Interface.xdat")))
        ' El original de ES/zips/system/l2.ini.zip, que lista ES/filelist.txt
        Assert.Equal("[Interfaz]" & vbCrLf & "HD=0" & vbCrLf, File.ReadAllText(Ruta("system/l2.ini")))
        ' With no other add-on left, the whole [Addons] section goes and only [Game] with its
        ' blank line remains.
        Assert.Equal({"[Game]", "Version=3", ""}, Ini())
        Assert.Equal("Instalar", desinstalar.Text)
        Assert.Equal("Información: Complemento desinstalado correctamente.", Mensajes.Single())
    End Sub

    <Fact>
    Public Sub A5_MigraElAddonsTxtAntiguoAVersionIni()
        ' addons.txt uses the same per-add-on sections as version.ini, but without the [Addons]
        ' header.
        File.WriteAllLines(Ruta("addons.txt"), {"[hd_ui]", "system\l2.ini"})

        Dim frm As frmAddons = Abrir()

        Assert.False(File.Exists(Ruta("addons.txt")))
        Assert.Equal({"[Addons]", "[hd_ui]", "system\l2.ini", ""}, Ini())
        Assert.Equal("Desinstalar", Boton(frm, "Interfaz HD").Text)
    End Sub

    <Fact>
    Public Sub A6_LaCabeceraArrastraYElBotonCierra()
        Dim movida As Point
        ' Arrancar runs Main with "addons" arguments and hands this lambda the form once it is
        ' shown.
        Dim frm As Form = Arrancar(Sub(v)
                                       Dim cabecera As Control = Todos(v).Single(Function(c) c.Text = "Complementos del Juego").Parent
                                       Dim antes As Point = v.Location
                                       ' Both the cursor and the event coordinates move by (30,
                                       ' 20), so the expected offset holds whichever of them the
                                       ' header uses for dragging.
                                       Cursor.Position = New Point(100, 100)
                                       Evento(cabecera, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                       Cursor.Position = New Point(130, 120)
                                       Evento(cabecera, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 35, 25, 0))
                                       Evento(cabecera, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 35, 25, 0))
                                       movida = New Point(v.Left - antes.X, v.Top - antes.Y)
                                       ' Clicking the close picture must end Application.Run;
                                       ' otherwise Arrancar only returns when the 60-second
                                       ' timeout fires, and the test fails.
                                       Evento(cabecera.Controls.OfType(Of PictureBox)().Single(), "OnClick", EventArgs.Empty)
                                   End Sub, "addons", Servidor & "ES/")

        Assert.IsType(Of frmAddons)(frm)
        Assert.Equal(New Point(30, 20), movida)
    End Sub

    <Fact>
    Public Sub A7_RegistraEnAddonsLog()
        Dim log As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "AutoUpdater", "addons.log")
        ' The log keeps growing across runs, so only the text appended after this length is
        ' inspected.
        Dim antes As Long = If(File.Exists(log), New FileInfo(log).Length, 0)

        Dim frm As New frmAddons()
        ' The third argument is the add-ons base URL; the log shows addons/addons.txt being built
        ' from it rather than from the filelist URL.
        frm.SetBaseURL(Servidor & "ES/", "ES", Servidor & "otro/")

        Dim nuevo As String = File.ReadAllText(log).Substring(CInt(antes))
        Assert.Contains("Addons List URL: " & Servidor & "otro/addons/addons.txt", nuevo)
    End Sub

    <Fact>
    Public Sub EnModoDePruebaSeSimulaSinTocarOtrosAddons()
        Dim otros As String() = {"[Addons]", "[hd_ui]", "system\l2.ini"}
        File.WriteAllLines(Ruta("version.ini"), otros)
        Dim frm As frmAddons = Abrir("http://127.0.0.1:1/ES/")
        Dim sonidos As Button = Boton(frm, "Pack de Sonidos")

        ' In test mode each click only toggles the button and shows a message; version.ini must
        ' stay exactly as written.
        sonidos.PerformClick()
        Assert.Equal("Desinstalar", sonidos.Text)
        sonidos.PerformClick()

        Assert.Equal("Instalar", sonidos.Text)
        Assert.Equal(otros, Ini())
        Assert.Equal(2, Mensajes.Count)
        Assert.StartsWith("Instalación Exitosa", Mensajes(0))
    End Sub

    <Fact>
    Public Sub SinCarpetasOSinZipsValidosEnElServidorNoSeInstala()
        Dim frm As frmAddons = Abrir()

        ' Pack de Sonidos no tiene carpetas en el servidor; el ZIP de Mapas está dañado
        For Each nombre As String In {"Pack de Sonidos", "Mapas"}
            Boton(frm, nombre).PerformClick()
            Assert.Equal("Instalar", Boton(frm, nombre).Text)
        Next

        Assert.False(File.Exists(Ruta("version.ini")))
        Assert.Equal(2, Mensajes.Count)
        Assert.All(Mensajes, Sub(m) Assert.StartsWith("Error: No se pudo instalar el complemento", m))
    End Sub

    ''' <summary>
    ''' The On* methods are protected, so reflection raises mouse and click events as real input
    ''' would.
    ''' </summary>
    Private Shared Sub Evento(ByVal c As Control, ByVal metodo As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub
End Class
