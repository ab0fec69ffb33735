Partial Class RejectReason
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents tbRejectReason As System.Windows.Forms.TextBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.tbRejectReason = New System.Windows.Forms.TextBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(224, 23)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Begrund hvorfor bestillingen afvises:"
		'
		'tbRejectReason
		'
		Me.tbRejectReason.Location = New System.Drawing.Point(16, 40)
		Me.tbRejectReason.Name = "tbRejectReason"
		Me.tbRejectReason.Size = New System.Drawing.Size(256, 20)
		Me.tbRejectReason.TabIndex = 1
		Me.tbRejectReason.Text = ""
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(48, 80)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(64, 32)
		Me.Button1.TabIndex = 3
		Me.Button1.Text = "OK"
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(176, 80)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(64, 32)
		Me.Button2.TabIndex = 4
		Me.Button2.Text = "Annuller"
		'
		'RejectReason
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(290, 128)
		Me.ControlBox = False
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.tbRejectReason)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "RejectReason"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Afvis bestilling"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

End Class
