<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSocketServidor
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSocketServidor))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtpuerto = New System.Windows.Forms.TextBox
        Me.btEscuchar = New System.Windows.Forms.Button
        Me.btDetenerEscucha = New System.Windows.Forms.Button
        Me.Txtlog = New System.Windows.Forms.TextBox
        Me.TxtMensaje = New System.Windows.Forms.TextBox
        Me.TxtMensajeRecibido = New System.Windows.Forms.TextBox
        Me.btEnviarMensaje = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btGrabar = New System.Windows.Forms.Button
        Me.btAyuda = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Puerto"
        '
        'txtpuerto
        '
        Me.txtpuerto.Location = New System.Drawing.Point(56, 9)
        Me.txtpuerto.Name = "txtpuerto"
        Me.txtpuerto.Size = New System.Drawing.Size(52, 20)
        Me.txtpuerto.TabIndex = 1
        Me.txtpuerto.Text = "890"
        '
        'btEscuchar
        '
        Me.btEscuchar.Location = New System.Drawing.Point(114, 7)
        Me.btEscuchar.Name = "btEscuchar"
        Me.btEscuchar.Size = New System.Drawing.Size(75, 23)
        Me.btEscuchar.TabIndex = 2
        Me.btEscuchar.Text = "Escuchar"
        Me.btEscuchar.UseVisualStyleBackColor = True
        '
        'btDetenerEscucha
        '
        Me.btDetenerEscucha.Location = New System.Drawing.Point(195, 7)
        Me.btDetenerEscucha.Name = "btDetenerEscucha"
        Me.btDetenerEscucha.Size = New System.Drawing.Size(99, 23)
        Me.btDetenerEscucha.TabIndex = 3
        Me.btDetenerEscucha.Text = "Detener Escucha"
        Me.btDetenerEscucha.UseVisualStyleBackColor = True
        '
        'Txtlog
        '
        Me.Txtlog.Location = New System.Drawing.Point(12, 35)
        Me.Txtlog.Multiline = True
        Me.Txtlog.Name = "Txtlog"
        Me.Txtlog.ReadOnly = True
        Me.Txtlog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Txtlog.Size = New System.Drawing.Size(467, 154)
        Me.Txtlog.TabIndex = 4
        '
        'TxtMensaje
        '
        Me.TxtMensaje.Location = New System.Drawing.Point(74, 185)
        Me.TxtMensaje.Name = "TxtMensaje"
        Me.TxtMensaje.Size = New System.Drawing.Size(203, 20)
        Me.TxtMensaje.TabIndex = 5
        Me.TxtMensaje.Visible = False
        '
        'TxtMensajeRecibido
        '
        Me.TxtMensajeRecibido.Location = New System.Drawing.Point(56, 172)
        Me.TxtMensajeRecibido.Multiline = True
        Me.TxtMensajeRecibido.Name = "TxtMensajeRecibido"
        Me.TxtMensajeRecibido.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.TxtMensajeRecibido.Size = New System.Drawing.Size(383, 33)
        Me.TxtMensajeRecibido.TabIndex = 6
        Me.TxtMensajeRecibido.Visible = False
        '
        'btEnviarMensaje
        '
        Me.btEnviarMensaje.Location = New System.Drawing.Point(283, 182)
        Me.btEnviarMensaje.Name = "btEnviarMensaje"
        Me.btEnviarMensaje.Size = New System.Drawing.Size(112, 23)
        Me.btEnviarMensaje.TabIndex = 7
        Me.btEnviarMensaje.Text = "Enviar a todos"
        Me.btEnviarMensaje.UseVisualStyleBackColor = True
        Me.btEnviarMensaje.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Mensaje:"
        Me.Label2.Visible = False
        '
        'btGrabar
        '
        Me.btGrabar.Enabled = False
        Me.btGrabar.Location = New System.Drawing.Point(311, 7)
        Me.btGrabar.Name = "btGrabar"
        Me.btGrabar.Size = New System.Drawing.Size(56, 23)
        Me.btGrabar.TabIndex = 9
        Me.btGrabar.Text = "Grabar"
        Me.btGrabar.UseVisualStyleBackColor = True
        Me.btGrabar.Visible = False
        '
        'btAyuda
        '
        Me.btAyuda.Location = New System.Drawing.Point(407, 7)
        Me.btAyuda.Name = "btAyuda"
        Me.btAyuda.Size = New System.Drawing.Size(59, 23)
        Me.btAyuda.TabIndex = 10
        Me.btAyuda.Text = "Ayuda"
        Me.btAyuda.UseVisualStyleBackColor = True
        '
        'FormSocketServidor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 213)
        Me.Controls.Add(Me.btAyuda)
        Me.Controls.Add(Me.btGrabar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btEnviarMensaje)
        Me.Controls.Add(Me.TxtMensajeRecibido)
        Me.Controls.Add(Me.TxtMensaje)
        Me.Controls.Add(Me.Txtlog)
        Me.Controls.Add(Me.btDetenerEscucha)
        Me.Controls.Add(Me.btEscuchar)
        Me.Controls.Add(Me.txtpuerto)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormSocketServidor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtpuerto As System.Windows.Forms.TextBox
    Friend WithEvents btEscuchar As System.Windows.Forms.Button
    Friend WithEvents btDetenerEscucha As System.Windows.Forms.Button
    Friend WithEvents Txtlog As System.Windows.Forms.TextBox
    Friend WithEvents TxtMensaje As System.Windows.Forms.TextBox
    Friend WithEvents TxtMensajeRecibido As System.Windows.Forms.TextBox
    Friend WithEvents btEnviarMensaje As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btGrabar As System.Windows.Forms.Button
    Friend WithEvents btAyuda As System.Windows.Forms.Button
End Class
