<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMensajes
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
	Public WithEvents MensajeTxt As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMensajes))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.MensajeTxt = New System.Windows.Forms.TextBox
		Me.OkBtn = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.MensajeTxt.AcceptsReturn = True
		Me.MensajeTxt.BackColor = System.Drawing.SystemColors.Window
		Me.MensajeTxt.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.MensajeTxt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MensajeTxt.ForeColor = System.Drawing.SystemColors.WindowText
		Me.MensajeTxt.Location = New System.Drawing.Point(12, 16)
		Me.MensajeTxt.MaxLength = 0
		Me.MensajeTxt.Multiline = True
		Me.MensajeTxt.Name = "MensajeTxt"
		Me.MensajeTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MensajeTxt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.MensajeTxt.Size = New System.Drawing.Size(682, 401)
		Me.MensajeTxt.TabIndex = 0
		Me.OkBtn.Location = New System.Drawing.Point(317, 423)
		Me.OkBtn.Name = "OkBtn"
		Me.OkBtn.Size = New System.Drawing.Size(73, 25)
		Me.OkBtn.TabIndex = 2
		Me.OkBtn.Text = "Ok"
		Me.OkBtn.UseVisualStyleBackColor = True
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(706, 452)
		Me.Controls.Add(Me.OkBtn)
		Me.Controls.Add(Me.MensajeTxt)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.Name = "frmMensajes"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Mensaje"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents OkBtn As System.Windows.Forms.Button
#End Region 
End Class
