Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

' Pruebas que comparten el servidor sustituto (stubs/serve.sh) y la carpeta del juego
' (la salida de las pruebas, desde donde corre el runner): nunca en paralelo.
<CollectionDefinition("Juego", DisableParallelization:=True)>
Public Class JuegoColeccion
    Implements ICollectionFixture(Of Servidor)
End Class

''' <summary>
''' Created once for the "Juego" collection, it reserves a free loopback port, starts stubs/serve.sh
''' on it through sh, and exposes the base URL.
''' </summary>
Public Class Servidor
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly proceso As Process

    Public Sub New()
        ' Binding port 0 lets the system choose a free port; the listener is stopped right away so
        ' the script can bind that port.
        Dim libre As New TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim puerto As Integer = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        Dim script As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "..", "stubs", "serve.sh"))
        ' exec makes the sh started here become the script's shell, so killing proceso stops the
        ' server itself; its output is discarded.
        proceso = Process.Start(New ProcessStartInfo("sh", "-c 'exec sh """ & script & """ " & puerto & " >/dev/null 2>&1'") With {.UseShellExecute = False})
        Url = "http://127.0.0.1:" & puerto & "/"
        ' The port is polled for up to about ten seconds (100 tries, 100 ms apart); if it never
        ' answers, the loop simply ends and the tests fail on their own.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", puerto)
                End Using
                Exit For
            Catch
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        proceso.Kill()
    End Sub
End Class

<Collection("Juego")>
Public MustInherit Class PruebaJuego
    Implements IDisposable

    Protected ReadOnly Servidor As String
    ''' <summary>
    ''' The test output folder doubles as the game folder that the forms read and write.
    ''' </summary>
    Protected ReadOnly Juego As String = Application.StartupPath
    ' Título y texto de cada MessageBox que mostraron los trabajos (se cierran solos)
    Protected ReadOnly Mensajes As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer only ticks while a message loop is pumping, which is the case inside
    ''' Application.Run and inside modal message boxes.
    ''' </summary>
    Private ReadOnly cerrador As New Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly reloj As Stopwatch = Stopwatch.StartNew()
    Private ReadOnly ventanas As New List(Of Form)
    Private vencido As Boolean = False

    Protected Sub New(ByVal srv As Servidor)
        Servidor = srv.Url
        ' Leftovers from earlier tests are removed so each test starts from the same empty game
        ' folder; File.Delete does not throw for a missing file.
        For Each d As String In {"system", "ui", "UI", "UpdateTemp"}
            If Directory.Exists(Ruta(d)) Then Directory.Delete(Ruta(d), True)
        Next
        For Each f As String In {"version.ini", "addons.txt", "launcher_update.bat", Path.Combine("..", "fuera.txt")}
            File.Delete(Ruta(f))
        Next
        AddHandler cerrador.Tick, AddressOf CerrarMensajes
        cerrador.Start()
    End Sub

    Protected Function Ruta(ByVal relativa As String) As String
        Return Path.Combine(Juego, relativa)
    End Function

    ' El gestor de complementos tal como lo abre el programa: SetBaseURL y la ventana mostrada
    Protected Function Abrir(Optional ByVal filelistUrl As String = Nothing) As frmAddons
        Dim frm As New frmAddons()
        frm.SetBaseURL(If(filelistUrl, Servidor & "ES/"), "ES")
        frm.Show()
        ventanas.Add(frm)
        Return frm
    End Function

    ' Arranca el programa por su Sub Main con estos argumentos; "accion" recibe su ventana ya mostrada.
    ' Falla si la ventana no se cierra sola.
    Protected Function Arrancar(ByVal accion As Action(Of Form), ParamArray args As String()) As Form
        Dim ventana As Form = Nothing
        ' Idle fires repeatedly, so the handler waits until one of the two forms is open and then
        ' unhooks itself, so accion runs only once.
        Dim mostrada As EventHandler = Sub()
                                           ventana = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is frmAddons OrElse TypeOf f Is frmUpdaterUpdate)
                                           If ventana Is Nothing Then Return
                                           RemoveHandler Application.Idle, mostrada
                                           If accion IsNot Nothing Then accion(ventana)
                                       End Sub
        AddHandler Application.Idle, mostrada
        ' The entry point is Program.Main; Invoke returns only after its Application.Run ends.
        GetType(frmAddons).Assembly.EntryPoint.Invoke(Nothing, New Object() {args})
        RemoveHandler Application.Idle, mostrada
        Assert.False(vencido, "La ventana no se cerró sola")
        Return ventana
    End Function

    Protected Shared Function Todos(ByVal c As Control) As IEnumerable(Of Control)
        ' Depth-first flattening of the control tree, with each parent listed before its children.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Todos(x)))
    End Function

    ' Nombres de los complementos listados, en orden
    Protected Shared Function Nombres(ByVal frm As Form) As String()
        ' Each add-on panel holds exactly one Button, and the first Label in that panel carries
        ' the add-on name.
        Return Todos(frm).OfType(Of Button)().Select(Function(b) b.Parent.Controls.OfType(Of Label)().First().Text).ToArray()
    End Function

    ' El botón Instalar/Desinstalar del panel del complemento
    Protected Shared Function Boton(ByVal frm As Form, ByVal nombre As String) As Button
        Return Todos(frm).OfType(Of Button)().Single(Function(b) b.Parent.Controls.OfType(Of Label)().First().Text = nombre)
    End Function

    Protected Function Ini() As String()
        Return File.ReadAllLines(Ruta("version.ini"))
    End Function

    Private Sub CerrarMensajes(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                ' The message box is recognized by the private type name and text field of the
                ' running Windows Forms implementation.
                Mensajes.Add(f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            End If
        Next
        ' Un trabajo que no termina no cuelga las pruebas
        If reloj.Elapsed > TimeSpan.FromSeconds(60) Then
            vencido = True
            Application.ExitThread()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cerrador.Dispose()
        ventanas.ForEach(Sub(f) f.Close())
    End Sub
End Class
