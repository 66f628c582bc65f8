<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.cRutaRecibos = New System.Windows.Forms.Label
        Me.groupBox3 = New System.Windows.Forms.GroupBox
        Me.cRutaArchivosSAT = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.progressBarTotal = New System.Windows.Forms.ProgressBar
        Me.buttonSellar = New System.Windows.Forms.Button
        Me.groupBoxAvance = New System.Windows.Forms.GroupBox
        Me.buttonSalir = New System.Windows.Forms.Button
        Me.groupBox3.SuspendLayout()
        Me.groupBoxAvance.SuspendLayout()
        Me.SuspendLayout()
        '
        'cRutaRecibos
        '
        Me.cRutaRecibos.AutoSize = True
        Me.cRutaRecibos.Location = New System.Drawing.Point(118, 54)
        Me.cRutaRecibos.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.cRutaRecibos.Name = "cRutaRecibos"
        Me.cRutaRecibos.Size = New System.Drawing.Size(35, 13)
        Me.cRutaRecibos.TabIndex = 3
        Me.cRutaRecibos.Text = "label3"
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.cRutaRecibos)
        Me.groupBox3.Controls.Add(Me.cRutaArchivosSAT)
        Me.groupBox3.Controls.Add(Me.label2)
        Me.groupBox3.Controls.Add(Me.label1)
        Me.groupBox3.Location = New System.Drawing.Point(7, 7)
        Me.groupBox3.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.groupBox3.Size = New System.Drawing.Size(528, 81)
        Me.groupBox3.TabIndex = 8
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "Ruta de archivos SAT"
        '
        'cRutaArchivosSAT
        '
        Me.cRutaArchivosSAT.AutoSize = True
        Me.cRutaArchivosSAT.Location = New System.Drawing.Point(118, 15)
        Me.cRutaArchivosSAT.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.cRutaArchivosSAT.Name = "cRutaArchivosSAT"
        Me.cRutaArchivosSAT.Size = New System.Drawing.Size(35, 13)
        Me.cRutaArchivosSAT.TabIndex = 2
        Me.cRutaArchivosSAT.Text = "label3"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(10, 54)
        Me.label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(104, 13)
        Me.label2.TabIndex = 1
        Me.label2.Text = "Ruta de los recibos :"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(10, 15)
        Me.label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(104, 30)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Ruta del certificado y del archivo llave:"
        '
        'progressBarTotal
        '
        Me.progressBarTotal.Location = New System.Drawing.Point(13, 23)
        Me.progressBarTotal.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.progressBarTotal.Name = "progressBarTotal"
        Me.progressBarTotal.Size = New System.Drawing.Size(511, 30)
        Me.progressBarTotal.Step = 1
        Me.progressBarTotal.TabIndex = 1
        '
        'buttonSellar
        '
        Me.buttonSellar.Location = New System.Drawing.Point(176, 156)
        Me.buttonSellar.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.buttonSellar.Name = "buttonSellar"
        Me.buttonSellar.Size = New System.Drawing.Size(85, 20)
        Me.buttonSellar.TabIndex = 6
        Me.buttonSellar.Text = "Firmar recibos"
        Me.buttonSellar.UseVisualStyleBackColor = True
        '
        'groupBoxAvance
        '
        Me.groupBoxAvance.Controls.Add(Me.progressBarTotal)
        Me.groupBoxAvance.Location = New System.Drawing.Point(7, 93)
        Me.groupBoxAvance.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.groupBoxAvance.Name = "groupBoxAvance"
        Me.groupBoxAvance.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.groupBoxAvance.Size = New System.Drawing.Size(528, 58)
        Me.groupBoxAvance.TabIndex = 5
        Me.groupBoxAvance.TabStop = False
        Me.groupBoxAvance.Text = "Avance"
        '
        'buttonSalir
        '
        Me.buttonSalir.Location = New System.Drawing.Point(331, 156)
        Me.buttonSalir.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.buttonSalir.Name = "buttonSalir"
        Me.buttonSalir.Size = New System.Drawing.Size(38, 21)
        Me.buttonSalir.TabIndex = 7
        Me.buttonSalir.Text = "Salir"
        Me.buttonSalir.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 173)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.buttonSellar)
        Me.Controls.Add(Me.groupBoxAvance)
        Me.Controls.Add(Me.buttonSalir)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "Form1"
        Me.Text = "Sellando archivos XML"
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.groupBoxAvance.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cRutaRecibos As System.Windows.Forms.Label
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents cRutaArchivosSAT As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents progressBarTotal As System.Windows.Forms.ProgressBar
    Private WithEvents buttonSellar As System.Windows.Forms.Button
    Private WithEvents groupBoxAvance As System.Windows.Forms.GroupBox
    Private WithEvents buttonSalir As System.Windows.Forms.Button

End Class
