Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Public Class StartTests

    Private Shared Function XWinInfo(ByVal arguments As String) As String
        ' Runs xwininfo and returns everything it writes to standard output.
        Return Process.Start(New ProcessStartInfo("xwininfo", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
    End Function

    ' The number of icons shown in the tray: the viewable windows in the sockets of trayer's "panel"
    ' window (a hidden icon stays docked, unmapped).
    Private Shared Function TrayIcons() As Integer
        ' Only lines indented by exactly eight spaces match, because 0x must follow the eighth
        ' space. Each match captures a window id.
        Dim icons As MatchCollection = Regex.Matches(XWinInfo("-name panel -tree"), "^ {8}(0x[0-9a-f]+)", RegexOptions.Multiline)
        ' Each captured window is queried again and counts only if xwininfo reports it as
        ' viewable.
        Return icons.Cast(Of Match)().Count(Function(icon) XWinInfo("-id " & icon.Groups(1).Value).Contains("IsViewable"))
    End Function

    <Fact>
    Public Sub StartShowsTheTrayIconAndLogsTheStart()
        ' Other programs may already show icons, so the counts are relative to this one.
        Dim iconsBefore As Integer = TrayIcons()
        Using app As New RunningApp
            RunningApp.WaitFor(Function() app.Log.Contains("CLIENT: Starter Ordrevindue - Version 3.26..."))
            RunningApp.WaitFor(Function() TrayIcons() = iconsBefore + 1)
        End Using
    End Sub

    <Fact>
    Public Sub AfslutAsksFirstAndEndsTheProgramOnYesOnly()
        Dim iconsBefore As Integer = TrayIcons()
        Using app As New RunningApp
            RunningApp.WaitFor(Function() TrayIcons() = iconsBefore + 1)
            ' BeginInvoke is used, not Ui, because the confirmation box is modal and would block
            ' until closed.
            Dim afslut As Action = AddressOf app.Form.MenuItem3.PerformClick
            app.Form.BeginInvoke(afslut)
            ' Answering No keeps the form and its tray icon.
            Assert.StartsWith("Afslut Ordrevinduet nu?", app.CloseMessageBox("No"))
            Assert.False(app.Ui(Function() app.Form.IsDisposed))
            Assert.Equal(iconsBefore + 1, TrayIcons())

            app.Form.BeginInvoke(afslut)
            app.CloseMessageBox("Yes")
            ' Answering Yes disposes the form, and the icon leaves the tray.
            RunningApp.WaitFor(Function() app.Form.IsDisposed AndAlso TrayIcons() = iconsBefore)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsChangedOnTheSettingsPageComeBackAtTheNextStart()
        ' Starting from "standard" makes choosing "bonprint" a real change.
        SaveSetting("Veldatec", "Settings", "PrintPort", "standard")
        Dim changed As Func(Of Form1, String) = Function(f) String.Join("|", f.tbUsername.Text, f.tbPassword.Text, f.cbAutoConfirm.Checked, f.cbUdskrivKopi.Checked, f.cbDiamond.Checked, f.cbSound.Checked, f.cbAutoStart.Checked, f.cbPrintPort.Text)
        Dim expected As String
        Using app As New RunningApp
            app.Ui(Sub()
                       app.Form.tbUsername.Text = "pizza"
                       app.Form.tbPassword.Text = "hemmelig"
                       ' Toggling each box gives a value unlike the stored one, whatever that
                       ' value was.
                       app.Form.cbAutoConfirm.Checked = Not app.Form.cbAutoConfirm.Checked
                       app.Form.cbUdskrivKopi.Checked = Not app.Form.cbUdskrivKopi.Checked
                       app.Form.cbDiamond.Checked = Not app.Form.cbDiamond.Checked
                       app.Form.cbSound.Checked = Not app.Form.cbSound.Checked
                       app.Form.cbAutoStart.Checked = Not app.Form.cbAutoStart.Checked
                       app.Form.cbPrintPort.SelectedItem = "bonprint"
                   End Sub)
            expected = app.Ui(Function() changed(app.Form))
            ' Waiting for the saved username shows the settings were written before the app
            ' closes.
            RunningApp.WaitFor(Function() GetSetting("Veldatec", "Settings", "Username") = "pizza")
        End Using
        Using nextStart As New RunningApp
            Assert.Equal(expected, nextStart.Ui(Function() changed(nextStart.Form)))
        End Using
    End Sub

    <Fact>
    Public Sub AutostartWritesAndRemovesTheRunValue()
        SaveSetting("Veldatec", "Settings", "AutoStart", "false")
        ' Reads the Run value the app writes; it is Nothing when absent.
        Dim run As Func(Of Object) = Function() Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run").GetValue("Ordrevindue")
        Using app As New RunningApp
            Assert.Null(run())
            app.Ui(Sub() app.Form.cbAutoStart.Checked = True)
            ' Checking the box writes the program's path at once, and unchecking removes the
            ' value.
            Assert.Equal(Application.ExecutablePath, run())
            app.Ui(Sub() app.Form.cbAutoStart.Checked = False)
            Assert.Null(run())
        End Using
    End Sub

    <Fact>
    Public Sub LogShowsTheNewestLineFirstAndIsCutPast1500Characters()
        Using app As New RunningApp
            app.Ui(Sub()
                       For i As Integer = 100 To 160
                           ' Each line is at least 45 characters ("TEST: " 6, "linje 100" 9, then
                           ' 30 x), so 61 lines pass 2700 characters and the log must be cut.
                           app.Form.add_log("TEST", "linje " & i & New String("x"c, 30))
                       Next
                   End Sub)
            RunningApp.WaitFor(Function() app.Log.Contains("TEST: linje 160"))
            Dim log As String = app.Log
            ' The newest line comes first.
            Assert.True(log.IndexOf("TEST: linje 160") < log.IndexOf("TEST: linje 159"))
            Assert.DoesNotContain("TEST: linje 100", log)
            ' The cut leaves 1499 to 1600 characters and no line break from index 1499 on.
            Assert.InRange(log.Length, 1499, 1600)
            Assert.Equal(-1, log.IndexOf(vbNewLine, 1499))
        End Using
    End Sub

End Class
