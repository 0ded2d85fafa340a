<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustodios
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents BtnOk As System.Windows.Forms.Button
	Public WithEvents LstCustodios As System.Windows.Forms.ListBox
	Public WithEvents LblFechaActualiz As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustodios))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.LstCustodios = New System.Windows.Forms.ListBox
		Me.BtnOk = New System.Windows.Forms.Button
		Me.LblFechaActualiz = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.LstCustodios.BackColor = System.Drawing.SystemColors.Window
		Me.LstCustodios.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstCustodios.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LstCustodios.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstCustodios.ItemHeight = 16
		Me.LstCustodios.Location = New System.Drawing.Point(8, 64)
		Me.LstCustodios.Name = "LstCustodios"
		Me.LstCustodios.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstCustodios.Size = New System.Drawing.Size(497, 260)
		Me.LstCustodios.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.LstCustodios, "Lista de Custodios")
		Me.BtnOk.BackColor = System.Drawing.SystemColors.Control
		Me.BtnOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.BtnOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BtnOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BtnOk.Location = New System.Drawing.Point(200, 334)
		Me.BtnOk.Name = "BtnOk"
		Me.BtnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BtnOk.Size = New System.Drawing.Size(113, 25)
		Me.BtnOk.TabIndex = 3
		Me.BtnOk.Text = "Ok"
		Me.BtnOk.UseVisualStyleBackColor = False
		Me.LblFechaActualiz.BackColor = System.Drawing.SystemColors.Control
		Me.LblFechaActualiz.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblFechaActualiz.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblFechaActualiz.ForeColor = System.Drawing.Color.Blue
		Me.LblFechaActualiz.Location = New System.Drawing.Point(248, 40)
		Me.LblFechaActualiz.Name = "LblFechaActualiz"
		Me.LblFechaActualiz.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblFechaActualiz.Size = New System.Drawing.Size(257, 17)
		Me.LblFechaActualiz.TabIndex = 2
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 14)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(321, 25)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Consulta de Códigos de Custodios"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(16, 40)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(257, 17)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Última actualización del arch. de configuración:"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(513, 363)
		Me.Controls.Add(Me.BtnOk)
		Me.Controls.Add(Me.LstCustodios)
		Me.Controls.Add(Me.LblFechaActualiz)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCustodios"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Consulta de Custodios"
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
