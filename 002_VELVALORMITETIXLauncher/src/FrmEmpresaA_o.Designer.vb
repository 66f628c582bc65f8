<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEmpresaAño
    Inherits Telerik.WinControls.UI.RadForm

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
        Me.TelerikMetroBlueTheme1 = New Telerik.WinControls.Themes.TelerikMetroBlueTheme()
        Me.RadLabel1 = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel2 = New Telerik.WinControls.UI.RadLabel()
        Me.lblVersion = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel3 = New Telerik.WinControls.UI.RadLabel()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.RadLabel4 = New Telerik.WinControls.UI.RadLabel()
        Me.RadLabel5 = New Telerik.WinControls.UI.RadLabel()
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox()
        Me.btnSiguiente = New Telerik.WinControls.UI.RadButton()
        Me.lblMsg = New Telerik.WinControls.UI.RadLabel()
        Me.SuspendLayout()
        '
        'RadLabel1
        '
        Me.RadLabel1.AutoSize = False
        Me.RadLabel1.Font = New System.Drawing.Font("Segoe UI Light", 20.25!)
        Me.RadLabel1.Location = New System.Drawing.Point(0, 12)
        Me.RadLabel1.Name = "RadLabel1"
        Me.RadLabel1.Size = New System.Drawing.Size(531, 40)
        Me.RadLabel1.Text = "Visualización e Indicadores VELVALOR"
        '
        'RadLabel3
        '
        Me.RadLabel3.AutoSize = False
        Me.RadLabel3.Location = New System.Drawing.Point(24, 58)
        Me.RadLabel3.Name = "RadLabel3"
        Me.RadLabel3.Size = New System.Drawing.Size(477, 32)
        Me.RadLabel3.Text = "La información a visualizar es muy grande. Seleccione las empresas y los años a cargar."
        '
        'RadLabel4
        '
        Me.RadLabel4.Location = New System.Drawing.Point(24, 96)
        Me.RadLabel4.Name = "RadLabel4"
        Me.RadLabel4.Size = New System.Drawing.Size(300, 18)
        Me.RadLabel4.Text = "Empresas"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(24, 116)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(300, 124)
        Me.CheckedListBox1.TabIndex = 0
        '
        'RadLabel5
        '
        Me.RadLabel5.Location = New System.Drawing.Point(340, 96)
        Me.RadLabel5.Name = "RadLabel5"
        Me.RadLabel5.Size = New System.Drawing.Size(161, 18)
        Me.RadLabel5.Text = "Años"
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.CheckOnClick = True
        Me.CheckedListBox2.Location = New System.Drawing.Point(340, 116)
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.Size = New System.Drawing.Size(161, 124)
        Me.CheckedListBox2.TabIndex = 1
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = False
        Me.lblMsg.Location = New System.Drawing.Point(24, 248)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(477, 32)
        Me.lblMsg.Text = ""
        '
        'btnSiguiente
        '
        Me.btnSiguiente.Location = New System.Drawing.Point(391, 286)
        Me.btnSiguiente.Name = "btnSiguiente"
        Me.btnSiguiente.Size = New System.Drawing.Size(110, 26)
        Me.btnSiguiente.TabIndex = 2
        Me.btnSiguiente.Text = "Siguiente"
        '
        'RadLabel2
        '
        Me.RadLabel2.AutoSize = False
        Me.RadLabel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RadLabel2.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.RadLabel2.ForeColor = System.Drawing.Color.DarkGray
        Me.RadLabel2.Name = "RadLabel2"
        Me.RadLabel2.Size = New System.Drawing.Size(531, 14)
        Me.RadLabel2.Text = "Desarrollado por MITETIX Technologies SA de CV"
        Me.RadLabel2.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = False
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 7.0!)
        Me.lblVersion.ForeColor = System.Drawing.Color.Silver
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(531, 14)
        Me.lblVersion.Text = "Ver: 1.0.0.0"
        Me.lblVersion.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrmEmpresaAño
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(531, 349)
        Me.Controls.Add(Me.RadLabel1)
        Me.Controls.Add(Me.RadLabel3)
        Me.Controls.Add(Me.RadLabel4)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.RadLabel5)
        Me.Controls.Add(Me.CheckedListBox2)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.btnSiguiente)
        Me.Controls.Add(Me.RadLabel2)
        Me.Controls.Add(Me.lblVersion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmEmpresaAño"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.ThemeName = "TelerikMetroBlue"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TelerikMetroBlueTheme1 As Telerik.WinControls.Themes.TelerikMetroBlueTheme
    Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblVersion As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel3 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents RadLabel4 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel5 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnSiguiente As Telerik.WinControls.UI.RadButton
    Friend WithEvents lblMsg As Telerik.WinControls.UI.RadLabel
End Class
