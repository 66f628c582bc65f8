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
        Me.ButtonTimbrar = New System.Windows.Forms.Button()
        Me.labelFallidos = New System.Windows.Forms.Label()
        Me.LabelCorrectos = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBarAvance = New System.Windows.Forms.ProgressBar()
        Me.GroupAvance = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RutaArchivos = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonSalir = New System.Windows.Forms.Button()
        Me.LabelPAC = New System.Windows.Forms.Label()
        Me.GroupAvance.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonTimbrar
        '
        Me.ButtonTimbrar.Location = New System.Drawing.Point(51, 289)
        Me.ButtonTimbrar.Name = "ButtonTimbrar"
        Me.ButtonTimbrar.Size = New System.Drawing.Size(166, 21)
        Me.ButtonTimbrar.TabIndex = 7
        Me.ButtonTimbrar.Text = "Timbrar recibos"
        Me.ButtonTimbrar.UseVisualStyleBackColor = True
        '
        'labelFallidos
        '
        Me.labelFallidos.Location = New System.Drawing.Point(417, 23)
        Me.labelFallidos.Name = "labelFallidos"
        Me.labelFallidos.Size = New System.Drawing.Size(101, 29)
        Me.labelFallidos.TabIndex = 3
        Me.labelFallidos.Text = "0"
        Me.labelFallidos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelCorrectos
        '
        Me.LabelCorrectos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCorrectos.Location = New System.Drawing.Point(137, 35)
        Me.LabelCorrectos.Name = "LabelCorrectos"
        Me.LabelCorrectos.Size = New System.Drawing.Size(92, 17)
        Me.LabelCorrectos.TabIndex = 2
        Me.LabelCorrectos.Text = "0"
        Me.LabelCorrectos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(305, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Envios fallidos :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Envios exitosos :"
        '
        'ProgressBarAvance
        '
        Me.ProgressBarAvance.Location = New System.Drawing.Point(14, 33)
        Me.ProgressBarAvance.Name = "ProgressBarAvance"
        Me.ProgressBarAvance.Size = New System.Drawing.Size(504, 23)
        Me.ProgressBarAvance.Step = 1
        Me.ProgressBarAvance.TabIndex = 1
        '
        'GroupAvance
        '
        Me.GroupAvance.Controls.Add(Me.ProgressBarAvance)
        Me.GroupAvance.Location = New System.Drawing.Point(12, 199)
        Me.GroupAvance.Name = "GroupAvance"
        Me.GroupAvance.Size = New System.Drawing.Size(533, 84)
        Me.GroupAvance.TabIndex = 11
        Me.GroupAvance.TabStop = False
        Me.GroupAvance.Text = "Avance"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RutaArchivos)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 39)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(533, 77)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Ruta donde estan los archivos"
        '
        'RutaArchivos
        '
        Me.RutaArchivos.Location = New System.Drawing.Point(6, 18)
        Me.RutaArchivos.Name = "RutaArchivos"
        Me.RutaArchivos.Size = New System.Drawing.Size(521, 43)
        Me.RutaArchivos.TabIndex = 0
        Me.RutaArchivos.Text = "Label3"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.labelFallidos)
        Me.GroupBox2.Controls.Add(Me.LabelCorrectos)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 122)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(533, 71)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Resultados"
        '
        'ButtonSalir
        '
        Me.ButtonSalir.Location = New System.Drawing.Point(296, 293)
        Me.ButtonSalir.Name = "ButtonSalir"
        Me.ButtonSalir.Size = New System.Drawing.Size(190, 17)
        Me.ButtonSalir.TabIndex = 8
        Me.ButtonSalir.Text = "Salir"
        Me.ButtonSalir.UseVisualStyleBackColor = True
        '
        'LabelPAC
        '
        Me.LabelPAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LabelPAC.Location = New System.Drawing.Point(12, 9)
        Me.LabelPAC.Name = "LabelPAC"
        Me.LabelPAC.Size = New System.Drawing.Size(533, 23)
        Me.LabelPAC.TabIndex = 12
        Me.LabelPAC.Text = "Timbrando recibos con :"
        Me.LabelPAC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 327)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelPAC)
        Me.Controls.Add(Me.ButtonTimbrar)
        Me.Controls.Add(Me.GroupAvance)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ButtonSalir)
        Me.Name = "Form1"
        Me.Text = "PrivaVia"
        Me.GroupAvance.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonTimbrar As System.Windows.Forms.Button
    Friend WithEvents labelFallidos As System.Windows.Forms.Label
    Friend WithEvents LabelCorrectos As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBarAvance As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupAvance As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RutaArchivos As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonSalir As System.Windows.Forms.Button
    Friend WithEvents LabelPAC As System.Windows.Forms.Label

End Class
