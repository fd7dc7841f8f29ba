''' <summary>
''' Runs the program's updater mode end to end through Arrancar and checks what it leaves in the
''' game folder. A successful run unpacks the zip into UpdateTemp, writes launcher_update.bat to
''' swap the executable, and sets [Updater] Version in version.ini while leaving the other sections
''' untouched. Failures must show an error box and still close the form.
''' </summary>
Public Class UpdaterTests
    Inherits PruebaJuego

    Public Sub New(ByVal srv As Servidor)
        MyBase.New(srv)
    End Sub

    <Fact>
    Public Sub B1_DescargaPreparaElBatYSubeLaVersion()
        File.WriteAllLines(Ruta("version.ini"), {"[Game]", "Version=3", "", "[Updater]", "Version=1", "", "[Addons]", "[hd_ui]"})

        Arrancar(Nothing, "updater", Servidor & "updater/AutoUpdater.zip", "7")

        Dim nuevo As String = Ruta("UpdateTemp/AutoUpdater.exe")
        Assert.True(File.Exists(nuevo))
        Dim bat As String = File.ReadAllText(Ruta("launcher_update.bat"))
        Assert.Contains("del """ & Ruta(Path.GetFileName(Application.ExecutablePath)) & """", bat)
        Assert.Contains("copy /Y """ & nuevo & """ """ & Ruta("AutoUpdater.exe") & """", bat)
        Assert.Equal({"[Game]", "Version=3", "", "[Updater]", "Version=7", "", "[Addons]", "[hd_ui]"}, Ini())
    End Sub

    <Fact>
    Public Sub B1_VersionIniPorDefectoOSinSeccionUpdater()
        Arrancar(Nothing, "updater", Servidor & "updater/AutoUpdater.zip", "7")
        ' Without a version.ini, a default file is created with Game version 0, the new updater
        ' version and an ES language setting.
        Assert.Equal({"[Game]", "Version=0", "", "[Updater]", "Version=7", "", "[Settings]", "Language=ES"}, Ini())

        ' El intento anterior dejó sus archivos en UpdateTemp
        File.WriteAllLines(Ruta("version.ini"), {"[Game]", "Version=3"})
        Arrancar(Nothing, "updater", Servidor & "updater/AutoUpdater.zip", "8")
        ' When [Updater] is missing, it is appended after a blank line and [Game] keeps its value.
        Assert.Equal({"[Game]", "Version=3", "", "[Updater]", "Version=8"}, Ini())
    End Sub

    <Fact>
    Public Sub B2_ErrorMuestraElMensajeYCierra()
        Dim titulo As String = ""
        ' With EN, the form title is in English even though the error text stays in Spanish.
        Arrancar(Sub(v) titulo = v.Controls.OfType(Of Label)().First().Text,
                 "updater", Servidor & "updater/no_existe.zip", "7", "EN")
        Assert.Equal("Updating Updater...", titulo)
        Assert.StartsWith("Error: Error al actualizar el actualizador:", Mensajes.Single())

        Mensajes.Clear()
        ' This zip downloads fine but contains no executable.
        Arrancar(Nothing, "updater", Servidor & "ES/zips/system/l2.ini.zip", "7")
        Assert.EndsWith("No se encontró ningún ejecutable en el ZIP", Mensajes.Single())
    End Sub
End Class
