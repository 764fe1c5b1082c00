Imports System.Net
Imports System.Net.Sockets
Imports System.IO

Public Class FormSocketServidor

    Private WithEvents socketServidor As New ClaseServidorSocket

    Private Sub btEscuchar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEscuchar.Click


        If (Val(txtpuerto.Text) <= 1) Then
            txtpuerto.Text = "890"
        End If
        ' Grabamos en disco el puerto utilizado
        Dim archivoPuerto As String = CurDir() & "\port.cfg"
        Dim escritor As New System.IO.StreamWriter(archivoPuerto)
        escritor.WriteLine(txtpuerto.Text)
        escritor.Close()

        If txtpuerto.Text <> "" Then
            Try
                socketServidor.Puerto = txtpuerto.Text
                socketServidor.IniciarEscucha()

                btEscuchar.Enabled = False
                txtpuerto.Enabled = False

                TxtMensaje.Enabled = True
                btEnviarMensaje.Enabled = True
                btDetenerEscucha.Enabled = True
                TxtMensaje.Focus()

            Catch ex As Exception
                MsgBox("Se ha producido un error al intentar establecer escucha por el puerto (puede estar ocupado)" & txtpuerto.Text & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End Try
        Else
            MsgBox("Debe indicar el puerto por el que establecer la escucha.", MsgBoxStyle.Information)
            txtpuerto.Focus()
        End If
    End Sub

    Private Sub socketServidor_NuevaConexion(ByVal IDTerminal As System.Net.IPEndPoint) Handles socketServidor.NuevaConexion
        CheckForIllegalCrossThreadCalls = False
    End Sub

    Private Sub socketServidor_ConexionTerminada(ByVal IDTerminal As System.Net.IPEndPoint) Handles socketServidor.ConexionTerminada
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of IPEndPoint)(AddressOf socketServidor_ConexionTerminada), IDTerminal)
            Exit Sub
        End If
        btEscuchar.Enabled = True
        txtpuerto.Enabled = True
    End Sub

    Private Sub socketServidor_DatosRecibidos(ByVal IDTerminal As System.Net.IPEndPoint) Handles socketServidor.DatosRecibidos
        ' Los datos llegan en el hilo del terminal: el registro y SendKeys se hacen en el hilo de la ventana, de uno en uno
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of IPEndPoint)(AddressOf socketServidor_DatosRecibidos), IDTerminal)
            Exit Sub
        End If
        Dim datos As String

        datos = socketServidor.ObtenerDatos(IDTerminal)

        Txtlog.Text = Txtlog.Text & vbCrLf & Now & " " & IDTerminal.Address.ToString & " " & datos & vbCrLf
        SendKeys.SendWait(EscaparSendKeys(datos))


    End Sub

    Private Shared Function EscaparSendKeys(ByVal texto As String) As String
        If texto Is Nothing Then Return texto
        Dim sb As New System.Text.StringBuilder(texto.Length)
        For Each c As Char In texto
            If "+^%~(){}[]".IndexOf(c) >= 0 Then
                sb.Append("{"c).Append(c).Append("}"c)
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub btEnviarMensaje_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEnviarMensaje.Click
        socketServidor.enviarMensajeTodosClientes(TxtMensaje.Text)
    End Sub

    Private Sub btDetenerEscucha_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDetenerEscucha.Click
        btEscuchar.Enabled = True
        txtpuerto.Enabled = True

        TxtMensaje.Enabled = False
        btEnviarMensaje.Enabled = False
        btDetenerEscucha.Enabled = False

        Try
            socketServidor.DetenerEscucha()
        Catch ex As Exception

            MsgBox("Error al detener la escucha:" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Information)

        End Try
    End Sub

    Private Sub formSocketServidor_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        End
    End Sub

    Private Sub FormSocketServidor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        btEscuchar.Enabled = True
        txtpuerto.Enabled = True

        TxtMensaje.Enabled = False
        btEnviarMensaje.Enabled = False
        btDetenerEscucha.Enabled = False

        Try
            socketServidor.DetenerEscucha()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormSocketServidor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each _IPAddress As System.Net.IPAddress In System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName).AddressList

            Me.Text = "BarcodeServer " & _IPAddress.ToString
        Next

        Dim datos As String
        Dim archivoPuerto As String = CurDir() & "\port.cfg"


        If System.IO.File.Exists(archivoPuerto) = True Then
            Dim lector As System.IO.StreamReader = New System.IO.StreamReader(archivoPuerto)
            datos = lector.ReadToEnd()
            lector.Close()
            txtpuerto.Text = datos.Trim()
        Else
            txtpuerto.Text = "890"
        End If

        If txtpuerto.Text <> "" Then
            Try
                socketServidor.Puerto = txtpuerto.Text
                socketServidor.IniciarEscucha()

                btEscuchar.Enabled = False
                txtpuerto.Enabled = False

                TxtMensaje.Enabled = True
                btEnviarMensaje.Enabled = True
                btDetenerEscucha.Enabled = True
                TxtMensaje.Focus()

            Catch ex As Exception
                MsgBox("Se ha producido un error al intentar establecer escucha por el puerto (puede estar ocupado)" & txtpuerto.Text & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End Try
        Else
            MsgBox("Debe indicar el puerto por el que establecer la escucha.", MsgBoxStyle.Information)
            txtpuerto.Focus()
        End If

        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGrabar.Click
        If Val(txtpuerto.Text) > 0 Then
            MsgBox("no vacio Hola          ")
        End If
    End Sub

    Private Sub btAyuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAyuda.Click
        Dim formAyuda As New Ayuda
        formAyuda.Text = "Ayuda"
        formAyuda.ShowDialog()
    End Sub
End Class
