Imports System.IO
Imports System.Net

''' <summary>
''' The order server stand-in (stubs/OrderServer) on port 18080, the proxy that test.sh gives the
''' program, with the login pizza/hemmelig and the web menu given.
''' </summary>
Public NotInheritable Class ShopServer
    Implements IDisposable

    Private ReadOnly server As Process

    Public Sub New(Optional ByVal menu As String = "")
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(ShopServer).Assembly.Location), "OrderServer.exe")
        Dim menuFile As String = Path.GetTempFileName()
        File.WriteAllText(menuFile, menu)
        server = Process.Start(New ProcessStartInfo("mono", """" & exe & """ 18080 pizza hemmelig """ & menuFile & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()
    End Sub

    Private Shared Function Send(ByVal path As String, Optional ByVal body As String = Nothing) As String
        Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
            Return If(body Is Nothing, client.DownloadString("http://127.0.0.1:18080/" & path), client.UploadString("http://127.0.0.1:18080/" & path, body))
        End Using
    End Function

    Public Sub Queue(ByVal line As String)
        Send("queue", line)
    End Sub

    ''' <summary>
    ''' How many times the client has asked for something that contains the text.
    ''' </summary>
    Public Function Asked(ByVal text As String) As Integer
        Return Send("requests").Split(vbLf).Count(Function(request) request.Contains(text))
    End Function

    Public Sub WaitUntilAsked(ByVal text As String, Optional ByVal times As Integer = 1)
        RunningApp.WaitFor(Function() Asked(text) >= times, 30)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
    End Sub

End Class
