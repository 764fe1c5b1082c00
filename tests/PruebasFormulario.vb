Imports System.IO

' Las pruebas comparten port.cfg en la carpeta actual: no deben ejecutarse en paralelo.
' Ninguna cierra FormSocketServidor: su FormClosed llama a End, que terminaría el proceso de pruebas.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ayudantes

    ''' <summary>
    ''' Port 0 makes the system choose a free port, which is read and then released. Another process
    ''' could take it before the test binds it.
    ''' </summary>
    Public Function PuertoLibre() As Integer
        Dim escucha As New TcpListener(IPAddress.Loopback, 0)
        escucha.Start()
        PuertoLibre = CType(escucha.LocalEndpoint, IPEndPoint).Port
        escucha.Stop()
    End Function

    Public Sub Esperar(ByVal condicion As Func(Of Boolean))
        ' DoEvents pumps the message loop while polling, so work the form queues from server
        ' threads onto its own thread can run. Without it, conditions on form controls could never
        ' become true. After 10 seconds the final Assert reports the failure.
        Dim limite As Date = Now.AddSeconds(10)
        Do Until condicion() OrElse Now > limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(condicion())
    End Sub

    Public Function Conecta(ByVal puerto As Integer) As Boolean
        Try
            ' Only opening the connection matters: Using closes it at once, so the server sees a
            ' connect followed immediately by a disconnect.
            Using terminal As New TcpClient("127.0.0.1", puerto)
                Return True
            End Using
        Catch ex As SocketException
            ' A refused connection means nothing is listening on that port.
            Return False
        End Try
    End Function

    Public Function ArchivoPuerto() As String
        ' CurDir is the process's current directory, where the form reads and writes port.cfg.
        Return Path.Combine(CurDir(), "port.cfg")
    End Function

    ' Muestra el formulario como el programa, leyendo el puerto de port.cfg (sin port.cfg si puerto es 0)
    Public Function MostrarFormulario(ByVal puerto As Integer) As FormSocketServidor
        ' File.Delete does nothing when the file is absent, so each test starts from a known
        ' state.
        File.Delete(ArchivoPuerto())
        If puerto > 0 Then File.WriteAllText(ArchivoPuerto(), puerto & vbCrLf)
        Dim formulario As New FormSocketServidor
        ' Show runs through CerrarDialogos so that a modal MsgBox raised while the form loads is
        ' closed instead of blocking the test.
        CerrarDialogos(AddressOf formulario.Show)
        Return formulario
    End Function

    ' Ejecuta la acción cerrando el diálogo modal que abra; devuelve su título y textos, o Nothing si no abrió ninguno
    Public Function CerrarDialogos(ByVal accion As Action) As String
        Dim textos As String = Nothing
        ' A Windows Forms Timer ticks on the UI thread while any message loop runs. The modal
        ' dialog's own loop provides one, so this handler can close the dialog the action is
        ' blocked on.
        Dim reloj As New Timer With {.Interval = 300}
        AddHandler reloj.Tick,
            Sub()
                For Each dialogo As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                    ' Only the texts of the last dialog closed are kept. Earlier ones are
                    ' overwritten.
                    textos = dialogo.Text & " " & String.Join(" ", dialogo.Controls.Cast(Of Control).Select(Function(c) c.Text))
                    dialogo.Close()
                Next
            End Sub
        reloj.Start()
        ' Blocks for as long as a modal dialog stays open. The timer closes it within about 300
        ' ms, and then the call returns.
        accion()
        reloj.Stop()
        Return textos
    End Function

    Public Function Pulsar(ByVal formulario As Form, ByVal boton As String) As String
        ' The button is looked up by Name among the form's direct child controls. The result is
        ' the text of the dialog the click opened, or Nothing if none opened.
        Return CerrarDialogos(AddressOf CType(formulario.Controls(boton), Button).PerformClick)
    End Function
End Module

''' <summary>
''' Drives FormSocketServidor through its named controls and port.cfg, and checks the listening port
''' with real TCP connections.
''' </summary>
Public Class PruebasFormulario

    <Fact>
    Public Sub ArrancaConElPuertoDePortCfg()
        Dim puerto As Integer = PuertoLibre()
        Dim formulario As FormSocketServidor = MostrarFormulario(puerto)
        Assert.StartsWith("BarcodeServer ", formulario.Text)
        Assert.Equal(puerto.ToString(), formulario.Controls("txtpuerto").Text.Trim())
        Assert.True(Conecta(puerto))
    End Sub

    <Fact>
    Public Sub SinPortCfgUsaElPuerto890()
        Dim formulario As FormSocketServidor = MostrarFormulario(0)
        Assert.Equal("890", formulario.Controls("txtpuerto").Text)
        ' Releases 890 so later tests can bind it.
        Pulsar(formulario, "btDetenerEscucha")
    End Sub

    <Fact>
    Public Sub DetenerYEscucharEnOtroPuerto()
        Dim primero As Integer = PuertoLibre()
        Dim formulario As FormSocketServidor = MostrarFormulario(primero)
        Dim txtpuerto As Control = formulario.Controls("txtpuerto")
        Pulsar(formulario, "btDetenerEscucha")
        ' A refused connection here proves the listener was really stopped.
        Assert.False(Conecta(primero))

        Dim segundo As Integer = PuertoLibre()
        txtpuerto.Text = segundo.ToString()
        ' Nothing means no error dialog appeared, so listening started on the new port. That port
        ' is the one saved to port.cfg, as the next line checks.
        Assert.Null(Pulsar(formulario, "btEscuchar"))
        Assert.Equal(segundo.ToString(), File.ReadAllText(ArchivoPuerto()).Trim())
        Assert.True(Conecta(segundo))
        Pulsar(formulario, "btDetenerEscucha")

        ' Un campo vacío pasa a 890; si 890 estuviera ocupado, el MsgBox se cierra solo
        txtpuerto.Text = ""
        Pulsar(formulario, "btEscuchar")
        Assert.Equal("890", txtpuerto.Text)
        Assert.Equal("890", File.ReadAllText(ArchivoPuerto()).Trim())
        Pulsar(formulario, "btDetenerEscucha")

        ' Un puerto ocupado muestra el MsgBox de error
        Dim ocupado As New TcpListener(IPAddress.Any, PuertoLibre())
        ocupado.Start()
        txtpuerto.Text = CType(ocupado.LocalEndpoint, IPEndPoint).Port.ToString()
        Assert.NotNull(Pulsar(formulario, "btEscuchar"))
        ocupado.Stop()
    End Sub

    <Fact>
    Public Sub UnCodigoVaAlRegistroYAlDesconectarseSeHabilitaEscuchar()
        Dim puerto As Integer = PuertoLibre()
        Dim formulario As FormSocketServidor = MostrarFormulario(puerto)
        ' El registro y los botones se tocan solo desde el hilo de la ventana
        Dim otroHilo As Boolean = False
        ' InvokeRequired is true when the handler runs off the form's thread. The Or keeps any
        ' single true across all events.
        AddHandler formulario.Controls("Txtlog").TextChanged, Sub() otroHilo = otroHilo Or formulario.InvokeRequired
        AddHandler formulario.Controls("btEscuchar").EnabledChanged, Sub() otroHilo = otroHilo Or formulario.InvokeRequired
        Dim terminal As New TcpClient("127.0.0.1", puerto)
        ' Sends exactly the 13 bytes of the code in one write.
        terminal.GetStream().Write(Text.Encoding.ASCII.GetBytes("7501234567890"), 0, 13)
        Esperar(Function() formulario.Controls("Txtlog").Text.Contains("127.0.0.1 7501234567890"))
        Assert.False(formulario.Controls("btEscuchar").Enabled)
        terminal.Close()
        ' After the terminal disconnects, the test expects the port field and the listen button to
        ' become enabled again.
        Esperar(Function() formulario.Controls("btEscuchar").Enabled AndAlso formulario.Controls("txtpuerto").Enabled)
        Assert.False(otroHilo)
    End Sub

    <Fact>
    Public Sub AyudaAbreUnDialogoSobreElPuerto()
        Dim formulario As FormSocketServidor = MostrarFormulario(PuertoLibre())
        Dim textos As String = Pulsar(formulario, "btAyuda")
        Assert.StartsWith("Ayuda ", textos)
        Assert.Contains("puerto", textos)
    End Sub

    <Fact>
    Public Sub GrabarMuestraSuMsgBox()
        Dim formulario As FormSocketServidor = MostrarFormulario(PuertoLibre())
        Dim btGrabar As Control = formulario.Controls("btGrabar")
        ' PerformClick does nothing unless the button can be selected, which requires it to be
        ' visible and enabled.
        btGrabar.Visible = True
        btGrabar.Enabled = True
        Assert.NotNull(Pulsar(formulario, "btGrabar"))
    End Sub
End Class
