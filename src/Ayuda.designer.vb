<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ayuda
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelAyuda = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LabelAyuda
        '
        Me.LabelAyuda.Location = New System.Drawing.Point(12, 9)
        Me.LabelAyuda.Name = "LabelAyuda"
        Me.LabelAyuda.Size = New System.Drawing.Size(360, 140)
        Me.LabelAyuda.TabIndex = 0
        Me.LabelAyuda.Text = "BarcodeServer escucha por el puerto indicado en ""Puerto"". El puerto se guarda en port.cfg y se usa en el siguiente arranque." & vbCrLf & vbCrLf & _
            "Cada código que envía un terminal se escribe en la ventana activa como si se tecleara, y se añade al registro con la hora y la dirección del terminal." & vbCrLf & vbCrLf & _
            "Escuchar inicia la escucha y Detener Escucha la detiene."
        '
        'Ayuda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 161)
        Me.Controls.Add(Me.LabelAyuda)
        Me.Name = "Ayuda"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelAyuda As System.Windows.Forms.Label
End Class
