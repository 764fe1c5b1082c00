Imports System.Collections.Concurrent

''' <summary>
''' Exercises ClaseServidorSocket directly with two real clients on a free port.
''' </summary>
Public Class PruebasServidor

    <Fact>
    Public Sub DosTerminalesConSusDatosMensajeATodosYDesconexion()
        Dim servidor As New ClaseServidorSocket
        ' Concurrent collections are used because the handlers run on the server's worker threads.
        Dim nuevas As New ConcurrentBag(Of Integer)
        Dim datos As New ConcurrentDictionary(Of Integer, String)
        Dim terminadas As New ConcurrentBag(Of Integer)
        AddHandler servidor.NuevaConexion, Sub(ByVal id As IPEndPoint) nuevas.Add(id.Port)
        ' The key is the client's local port, which equals the port in the server's endpoint ID.
        ' ObtenerDatos is read inside the handler, before a later read can replace Datos.
        AddHandler servidor.DatosRecibidos, Sub(ByVal id As IPEndPoint) datos(id.Port) = servidor.ObtenerDatos(id)
        AddHandler servidor.ConexionTerminada, Sub(ByVal id As IPEndPoint) terminadas.Add(id.Port)
        servidor.Puerto = PuertoLibre()
        servidor.IniciarEscucha()

        Dim a As New TcpClient("127.0.0.1", servidor.Puerto)
        Dim b As New TcpClient("127.0.0.1", servidor.Puerto)
        Dim puertoA As Integer = CType(a.Client.LocalEndPoint, IPEndPoint).Port
        Dim puertoB As Integer = CType(b.Client.LocalEndPoint, IPEndPoint).Port
        a.GetStream().Write(Text.Encoding.ASCII.GetBytes("AAA111"), 0, 6)
        b.GetStream().Write(Text.Encoding.ASCII.GetBytes("BBB222"), 0, 6)
        ' Each six-byte write is expected to arrive in a single Receive, so each entry holds the
        ' full text.
        Esperar(Function() datos.Count = 2)
        Assert.Equal("AAA111", datos(puertoA))
        Assert.Equal("BBB222", datos(puertoB))
        Assert.Equal({puertoA, puertoB}.OrderBy(Function(p) p), nuevas.OrderBy(Function(p) p))

        servidor.enviarMensajeTodosClientes("hola")
        For Each terminal As TcpClient In {a, b}
            Dim leido(3) As Byte
            ' Read may return fewer than 4 bytes. The test assumes "hola" arrives in one piece.
            terminal.GetStream().Read(leido, 0, 4)
            Assert.Equal("hola", Text.Encoding.ASCII.GetString(leido))
        Next

        a.Close()
        ' Closing a makes its server-side Receive return 0, which raises ConexionTerminada for its
        ' port only, while b stays connected.
        Esperar(Function() terminadas.Contains(puertoA))
        Assert.DoesNotContain(puertoB, terminadas)
        ' Stops the listener and closes b's server-side socket.
        servidor.DetenerEscucha()
    End Sub
End Class
