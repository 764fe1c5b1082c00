Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Accepts TCP terminals on one background thread and reads each terminal on its own background
''' thread. Terminals are kept in a dictionary keyed by remote endpoint. Connect, data and
''' disconnect are reported through events that are raised on those worker threads, not on the
''' caller's thread.
''' </summary>
Public Class ClaseServidorSocket

    ' Un terminal conectado: su dirección, su socket y los últimos datos que ha enviado
    Private Class Terminal
        Public ID As IPEndPoint
        Public Socket As Socket
        ''' <summary>
        ''' Holds only the text of the latest Receive and is replaced each time, so a code split
        ''' across two reads arrives as two DatosRecibidos events.
        ''' </summary>
        Public Datos As String
    End Class

    Private escucha As TcpListener
    ''' <summary>
    ''' Every read or change of this dictionary, and of each Terminal's Datos, happens under
    ''' SyncLock on this same object.
    ''' </summary>
    Private terminales As New Dictionary(Of IPEndPoint, Terminal)

    ''' <summary>
    ''' Must be set before IniciarEscucha, which is the only place it is read.
    ''' </summary>
    Public Puerto As Integer

    Public Event NuevaConexion(ByVal IDTerminal As System.Net.IPEndPoint)
    Public Event ConexionTerminada(ByVal IDTerminal As System.Net.IPEndPoint)
    Public Event DatosRecibidos(ByVal IDTerminal As System.Net.IPEndPoint)

    Public Sub IniciarEscucha()
        ' Si el puerto está ocupado, la excepción llega al llamador
        escucha = New TcpListener(IPAddress.Any, Puerto)
        escucha.Start()

        Dim hilo As New Thread(AddressOf EsperarTerminales)
        hilo.IsBackground = True
        ' The listener is passed in so the thread keeps using this instance even if a later call
        ' replaces escucha.
        hilo.Start(escucha)
    End Sub

    Public Function ObtenerDatos(ByVal IDTerminal As IPEndPoint) As String
        SyncLock terminales
            ' Throws KeyNotFoundException once LeerTerminal has removed the terminal, for example
            ' when called from a ConexionTerminada handler.
            Return terminales(IDTerminal).Datos
        End SyncLock
    End Function

    Public Sub enviarMensajeTodosClientes(ByVal Datos As String)
        ' Encoding.ASCII turns any character outside ASCII into '?'.
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(Datos)
        SyncLock terminales
            For Each t As Terminal In terminales.Values
                t.Socket.Send(bytes)
            Next
        End SyncLock
    End Sub

    Public Sub DetenerEscucha()
        ' Stopping the listener makes AcceptSocket throw, which ends EsperarTerminales. Closing
        ' each socket makes its pending Receive fail, so each LeerTerminal removes its terminal
        ' and raises ConexionTerminada.
        escucha.Stop()
        SyncLock terminales
            For Each t As Terminal In terminales.Values
                t.Socket.Close()
            Next
        End SyncLock
    End Sub

    Private Sub EsperarTerminales(ByVal oEscucha As Object)
        Dim escuchaActual As TcpListener = oEscucha
        Do
            Dim t As New Terminal
            Try
                t.Socket = escuchaActual.AcceptSocket()
            Catch ex As Exception
                ' Se ha detenido la escucha
                Exit Sub
            End Try

            ' The endpoint includes the client's port, so two terminals on the same host get
            ' distinct keys.
            t.ID = t.Socket.RemoteEndPoint
            SyncLock terminales
                terminales(t.ID) = t
            End SyncLock
            RaiseEvent NuevaConexion(t.ID)

            Dim hilo As New Thread(AddressOf LeerTerminal)
            hilo.IsBackground = True
            hilo.Start(t)
        Loop
    End Sub

    Private Sub LeerTerminal(ByVal oTerminal As Object)
        Dim t As Terminal = oTerminal

        Dim buffer(1023) As Byte
        Dim leidos As Integer
        Do
            Try
                ' Receive blocks until data arrives and returns 0 when the peer closes. An
                ' exception, such as the socket being closed by DetenerEscucha, is treated the
                ' same way.
                leidos = t.Socket.Receive(buffer)
            Catch ex As Exception
                leidos = 0
            End Try
            If leidos = 0 Then Exit Do

            SyncLock terminales
                ' The buffer holds 1024 bytes, so a 13-byte code like "7501234567890" usually
                ' arrives whole, while longer input is split over several events.
                t.Datos = Encoding.ASCII.GetString(buffer, 0, leidos)
            End SyncLock
            RaiseEvent DatosRecibidos(t.ID)
        Loop

        ' The order is close, then remove under the lock, then raise the event, so ObtenerDatos
        ' for this ID already fails inside the handler.
        t.Socket.Close()
        SyncLock terminales
            terminales.Remove(t.ID)
        End SyncLock
        RaiseEvent ConexionTerminada(t.ID)
    End Sub
End Class
