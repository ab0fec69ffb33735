Imports System.IO
Imports System.Text

Public Class PrintTests

    ''' <summary>
    ''' Spool files are compared as code page 1252 bytes, one byte per character of the parsed text.
    ''' </summary>
    Private Shared ReadOnly Cp1252 As Encoding = Encoding.GetEncoding(1252)

    Private Shared Function PrintPort(ByVal port As String) As RunningApp
        ' The port is stored before the app starts, so the new instance opens with this port.
        SaveSetting("Veldatec", "Settings", "PrintPort", port)
        Dim app As New RunningApp
        app.Ui(Sub() app.Form.MenuItem2.PerformClick())
        Return app
    End Function

    ''' <summary>
    ''' A receipt printer on a serial port: a pty that socat links as /dev/ttyUSB9 and whose
    ''' other end socat copies to standard output.
    ''' </summary>
    Private Shared Function SerialPrinter() As Process
        Dim socat As Process = Process.Start(New ProcessStartInfo("socat", "-u PTY,link=/dev/ttyUSB9,raw,echo=0 STDOUT") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The app must not look for the port before socat has made the link.
        RunningApp.WaitFor(Function() File.Exists("/dev/ttyUSB9"))
        Return socat
    End Function

    Private Shared Sub Unplug(ByVal printer As Process)
        printer.Kill()
        printer.WaitForExit()
        ' Removing the link means the next SerialPrinter's File.Exists wait only passes once a new
        ' link exists.
        File.Delete("/dev/ttyUSB9")
    End Sub

    Private Shared Function Received(ByVal printer As Process, ByVal count As Integer) As Byte()
        ' Blocks until count bytes have arrived; if socat's output ends first, the remaining bytes
        ' stay zero and the comparison fails.
        Dim bytes(count - 1) As Byte
        Dim read As Integer = 0
        While read < count
            Dim n As Integer = printer.StandardOutput.BaseStream.Read(bytes, read, count - read)
            If n = 0 Then Exit While
            read += n
        End While
        Return bytes
    End Function

    Private Shared ReadOnly TestPrint As String = "control|double_height" & vbCrLf & "control|align_center" & vbCrLf & "control|double_width" & vbCrLf & "TEST PRINT" & vbCrLf &
        "control|align_left" & vbCrLf & "control|double_height_off" & vbCrLf & "control|double_width_off" & vbCrLf & "ABCDEFGHIJKLMNOPQRSTUVWXYZÆØÅ"

    <Fact>
    Public Sub TestPrintToBonprintSpoolsTheReceiptAndReportsAMissingFolder()
        Dim folder As String = RunningApp.NewFolder("WINSPOOL_DIR")
        Using app As RunningApp = PrintPort("bonprint")
            app.Ui(Sub() app.Form.buttonTestPrint.PerformClick())
            ' PerformClick inside Ui runs the print synchronously, so exactly one spool file
            ' exists here.
            Dim spooled As String = Directory.GetFiles(folder).Single()
            ' The spool file holds the parsed receipt followed by a form feed.
            Assert.Equal(Cp1252.GetBytes(New SolrizaPosPrint().ParsePosData(TestPrint) & vbFormFeed), File.ReadAllBytes(spooled))

            Directory.Delete(folder, True)
            ' Click rather than Ui is used here, because the error message box is modal and would
            ' block the invoke.
            RunningApp.Click(app.Form.buttonTestPrint)
            Assert.Equal("Print fejltet - se venligst mere under 'Log'", app.CloseMessageBox())
        End Using
    End Sub

    <Fact>
    Public Sub TestPrintToASerialPortSendsTheEscPosBytes()
        Using printer As Process = SerialPrinter(), app As RunningApp = PrintPort("/dev/ttyUSB9")
            app.Ui(Sub() app.Form.buttonTestPrint.PerformClick())
            ' The serial port gets the parsed receipt with no form feed.
            Dim expected As Byte() = Encoding.ASCII.GetBytes(New SolrizaPosPrint().ParsePosData(TestPrint))
            Assert.Equal(expected, Received(printer, expected.Length))
            Unplug(printer)
        End Using
    End Sub

    <Fact>
    Public Sub TestPrintIsDisabledForStandard()
        Using app As RunningApp = PrintPort("standard")
            ' With the port set to "standard", test print is disabled.
            Assert.False(app.Ui(Function() app.Form.buttonTestPrint.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub ScriptPrintsAReceiptAndReportsAFailureAsFalse()
        Dim folder As String = RunningApp.NewFolder("WINSPOOL_DIR")
        Using printer As Process = SerialPrinter(), app As RunningApp = PrintPort("bonprint")
            Dim script As New SolrizaJavascript
            Assert.True(app.Ui(Function() script.PrintPosData("Kvittering")))
            Assert.Contains("Kvittering", File.ReadAllText(Directory.GetFiles(folder).Single()))

            Unplug(printer)
            app.Ui(Sub() app.Form.cbPrintPort.Text = "/dev/ttyUSB9")
            ' Once the serial printer is unplugged, PrintPosData returns False and logs a
            ' JAVASCRIPT line.
            Assert.False(app.Ui(Function() script.PrintPosData("Kvittering")))
            RunningApp.WaitFor(Function() app.Log.Contains("JAVASCRIPT: "))
        End Using
    End Sub

End Class
