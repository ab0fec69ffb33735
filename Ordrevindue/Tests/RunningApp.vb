Imports System.Reflection

''' <summary>
''' Starts Ordrevindue as its entry point does (My.MyApplication on an STA thread, with Form1's
''' default instance as the main window) and ends it as "Afslut" does.
''' </summary>
Public NotInheritable Class RunningApp
    Implements IDisposable

    Public Form As Form1
    Private ReadOnly thread As Thread

    Public Sub New()
        Dim loaded As New ManualResetEventSlim()
        thread = New Thread(Sub()
                                Form = Global.Ordrevindue.My.MyProject.Forms.Form1
                                AddHandler Form.Load, Sub() loaded.Set()
                                Call New Global.Ordrevindue.My.MyApplication().Run(New String() {})
                            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        Assert.True(loaded.Wait(30000), "Ordrevindue did not start")
    End Sub

    Public Function Ui(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub Ui(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    Public ReadOnly Property Log As String
        Get
            Return Ui(Function() Form.tbLog.Text)
        End Get
    End Property

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15)
        Dim deadline As Date = Now.AddSeconds(seconds)
        While Not condition()
            Assert.True(Now < deadline, "Timed out waiting")
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' A new empty folder, named by the environment variable.
    ''' </summary>
    Public Shared Function NewFolder(ByVal variable As String) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable(variable, folder)
        Return folder
    End Function

    ''' <summary>
    ''' Waits for a window of the type to be shown.
    ''' </summary>
    Public Shared Function OpenForm(ByVal typeName As String) As Form
        Dim found As Form = Nothing
        WaitFor(Function()
                    found = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                    Return found IsNot Nothing
                End Function)
        Return found
    End Function

    ''' <summary>
    ''' Waits for a message box, closes it (or presses the button of that text as the user does) and
    ''' returns its text.
    ''' </summary>
    Public Function CloseMessageBox(Optional ByVal button As String = Nothing) As String
        Dim box As Form = OpenForm("MessageBoxForm")
        Dim text As String = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
        If button Is Nothing Then
            Ui(Sub() box.Close())
        Else
            Dim pressed As Button = box.Controls.OfType(Of Button)().Single(Function(b) b.Text = button)
            pressed.BeginInvoke(New Action(AddressOf pressed.PerformClick))
        End If
        Return text
    End Function

    ''' <summary>
    ''' Clicks as the user does; a dialog that the click opens stays open.
    ''' </summary>
    Public Shared Sub Click(ByVal button As Button)
        button.BeginInvoke(New Action(AddressOf button.PerformClick))
        button.Invoke(New Action(Sub() Return))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then
            Ui(Sub()
                   GetType(Form1).GetField("AllowEndProgram", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, True)
                   Form.Close()
               End Sub)
        End If
        thread.Join(10000)
    End Sub

End Class
