''' <summary>
''' The caller reads tbRejectReason.Text after ShowDialog returns; Annuller empties it first.
''' </summary>
Public Class RejectReason

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' OK does nothing while the reason is empty.
		If tbRejectReason.Text = "" Then
			Exit Sub
		End If
		Form.ActiveForm.Close()
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		tbRejectReason.Text = ""
		Form.ActiveForm.Close()
	End Sub
End Class
