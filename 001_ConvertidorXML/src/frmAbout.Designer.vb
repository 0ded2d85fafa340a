<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
	Public WithEvents BtnOk As System.Windows.Forms.Button
	Public WithEvents LblPrograma As System.Windows.Forms.Label
	Public WithEvents LblVersion As System.Windows.Forms.Label
	Public WithEvents LblParticipante As System.Windows.Forms.Label
	Public WithEvents LblFechaActualiz As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.BtnOk = New System.Windows.Forms.Button
		Me.LblPrograma = New System.Windows.Forms.Label
		Me.LblVersion = New System.Windows.Forms.Label
		Me.LblParticipante = New System.Windows.Forms.Label
		Me.LblFechaActualiz = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.LblPrograma.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblPrograma.Location = New System.Drawing.Point(16, 14)
		Me.LblPrograma.Name = "LblPrograma"
		Me.LblPrograma.Size = New System.Drawing.Size(377, 25)
		Me.LblVersion.Location = New System.Drawing.Point(16, 44)
		Me.LblVersion.Name = "LblVersion"
		Me.LblVersion.Size = New System.Drawing.Size(377, 17)
		Me.LblParticipante.Location = New System.Drawing.Point(16, 68)
		Me.LblParticipante.Name = "LblParticipante"
		Me.LblParticipante.Size = New System.Drawing.Size(377, 17)
		Me.LblFechaActualiz.ForeColor = System.Drawing.Color.Blue
		Me.LblFechaActualiz.Location = New System.Drawing.Point(16, 92)
		Me.LblFechaActualiz.Name = "LblFechaActualiz"
		Me.LblFechaActualiz.Size = New System.Drawing.Size(377, 17)
		Me.BtnOk.Location = New System.Drawing.Point(148, 124)
		Me.BtnOk.Name = "BtnOk"
		Me.BtnOk.Size = New System.Drawing.Size(113, 25)
		Me.BtnOk.TabIndex = 0
		Me.BtnOk.Text = "Ok"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(409, 161)
		Me.Controls.Add(Me.BtnOk)
		Me.Controls.Add(Me.LblPrograma)
		Me.Controls.Add(Me.LblVersion)
		Me.Controls.Add(Me.LblParticipante)
		Me.Controls.Add(Me.LblFechaActualiz)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAbout"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Acerca de..."
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
