''' <summary>
''' Shows a balloon tip on a tray icon.
''' </summary>
Public Class NotifyBalloon

    Public Enum BalloonMessageType
        Info = ToolTipIcon.Info
    End Enum

    Public Shared Sub Show(ByVal icon As NotifyIcon, ByVal title As String, ByVal text As String, ByVal type As BalloonMessageType, ByVal timeout As Integer)
        icon.ShowBalloonTip(timeout, title, text, CType(type, ToolTipIcon))
    End Sub

End Class
