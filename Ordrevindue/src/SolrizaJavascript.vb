''' <summary>
''' Exposes a COM-visible entry point: each call builds a new SolrizaPosPrint, returns its result,
''' and on any exception logs the message and returns False.
''' </summary>
<ComClass(), _
 System.Runtime.InteropServices.ComVisible(True), _
 System.Security.Permissions.PermissionSet( _
 System.Security.Permissions.SecurityAction.Demand, _
 Name:="FullTrust")> _
Public Class SolrizaJavascript

    Public Function PrintPosData(ByVal data As String) As Boolean
        Try
            Dim sp As SolrizaPosPrint
            sp = New SolrizaPosPrint
            Return sp.PrintPosData(data)
        Catch ex As Exception
            Form1.add_log("JAVASCRIPT", ex.Message)
            Return False
        End Try

    End Function

End Class
