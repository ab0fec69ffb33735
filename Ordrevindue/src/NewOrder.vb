Option Strict Off
Option Explicit On 
''' <summary>
''' Bottom-right pop-up for a new order. The caller reads return_value ("confirm", "reject" or
''' "show") and reject_reason after it closes.
''' </summary>
Public Class NewOrder

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	'This global variable holds the return value.
	Public return_value As String = ""
	Public reject_reason As String = ""

	'The click event on the confirm button sets return_value to confirm, and 
	'closes the form.
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		return_value = "confirm"
		Me.Close()
	End Sub

	'The click event on the reject button asks for a reason, sets return_value to reject
	'and closes the form when a reason is given.
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		Dim rr As RejectReason
		rr = New RejectReason
		rr.ShowDialog()
		' Cancel or an empty reason leaves the pop-up open and return_value unchanged, so the
		' sound keeps playing.
		If rr.tbRejectReason.Text <> "" Then
			reject_reason = rr.tbRejectReason.Text
			return_value = "reject"
			Me.Close()
		End If
		rr.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        return_value = "show"
        Me.Close()
    End Sub

    Private Sub NewOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs before the form is shown, so this overrides the designer's CenterScreen start
        ' position.
        Me.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        Me.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        Me.TimerSound.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the sound whichever button closed the form.
    ''' </summary>
    Private Sub NewOrder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.TimerSound.Enabled = False
    End Sub

    Private Sub TimerSound_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSound.Tick
        ' The checkbox is read on every tick, so toggling it takes effect within one interval.
        If Form1.cbSound.Checked Then
            System.Media.SystemSounds.Asterisk.Play()
        End If
    End Sub
End Class
