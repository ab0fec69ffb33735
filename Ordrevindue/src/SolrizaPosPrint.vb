' Turns a line-based order text into printer command bytes and sends them to a Windows print queue
' or a serial port, chosen by the text of Form1.cbPrintPort. PrintPosData is the entry point. On
' the spooler path it calls PrintText, which runs ParsePosData and, while PrinterName is empty,
' FindPosPrinter to fill it. On the serial path it writes ParsePosData output straight to
' Form1.SerialPort1. PrinterName is kept per instance, so the printer search runs at most once per
' object.
Imports System.Drawing.Printing
Public Class SolrizaPosPrint
    Public PrinterName As String = ""

    ''' <summary>
    ''' Returns False for "standard" without printing and True after a serial write. For "bonprint"
    ''' it returns True only when PrintText reports code 0. Serial port exceptions are not caught
    ''' here.
    ''' </summary>
    Public Function PrintPosData(ByVal data As String) As Boolean
        If Form1.cbPrintPort.Text = "standard" Then
            Return False
        End If

        If Form1.cbPrintPort.Text = "bonprint" Then

            Form1.add_log("PRINT", "Printer via bonprint")
            Return PrintText(data) = 0
        Else
            Form1.add_log("PRINT", "Printer via serielport " + Form1.cbPrintPort.Text)

            ' The port is set up only while closed, so an open port keeps its earlier name and
            ' baud rate even if the combo text has changed.
            If Form1.SerialPort1.IsOpen = False Then
                Form1.SerialPort1.BaudRate = 19200
                Form1.SerialPort1.PortName = Form1.cbPrintPort.Text
                Form1.SerialPort1.Open()
            End If

            Form1.SerialPort1.Write(ParsePosData(data))

            Return True
        End If
    End Function

    ''' <summary>
    ''' Picks the last installed printer whose lowercased name contains "bonprint". Otherwise it
    ''' falls back to the default printer, leaving PrinterName unchanged if that name is empty.
    ''' </summary>
    Function FindPosPrinter() As String

        Dim oPageSetting As PageSettings
        Dim sPrinter As String
        Dim oPrinterSettings As PrinterSettings
        Dim Str As String
        Dim SolrizaPrinter As String = ""

        For Each sPrinter In PrinterSettings.InstalledPrinters

            oPrinterSettings = New PrinterSettings
            oPrinterSettings.PrinterName = sPrinter
            oPageSetting = New PageSettings(oPrinterSettings)

            ' The leading space puts any match at index 1 or more, so the > 0 test also accepts
            ' names starting with "bonprint".
            Str = " " + sPrinter
            If Str.ToLower().IndexOf("bonprint") > 0 Then
                SolrizaPrinter = sPrinter
            End If
        Next

        If SolrizaPrinter <> "" Then
            PrinterName = SolrizaPrinter
            Return PrinterName
        End If

        'hvis bon printeren ikke er fundet, bruger vi default printer
        oPrinterSettings = New PrinterSettings
        If (oPrinterSettings.PrinterName <> "") Then
            PrinterName = oPrinterSettings.PrinterName
        End If

        Return PrinterName
    End Function

    ''' <summary>
    ''' Each input line is either "control|name" or plain text. Commands append control sequences or
    ''' change style flags, and text lines get letter swaps and CRLF. Example:
    ''' "control|align_center" then "Hello" gives initialiser, ESC a 1, "Hello" CRLF, cut, CR.
    ''' </summary>
    Function ParsePosData(ByVal txt As String) As String
        Dim ESC As String = Chr(27)
        Dim GS As String = Chr(29)
        Dim initialiser As String = ESC + "@" + ESC + "t" + Chr(0)
        Dim logo As String = ""
        Dim ret As String
        Dim left As String
        Dim center As String
        Dim right As String
        Dim paper_cut As String
        Dim data() As String
        Dim d() As String
        Dim i As Integer
        Dim col As String
        Dim fontHeight As Boolean = False
        Dim fontWidth As Boolean = False
        Dim fontUnderline As Boolean = False
        Dim style_sel As Boolean = False
        Dim style_set As Integer = 0
        Dim style_height As Integer = &H10
        Dim style_width As Integer = &H20
        Dim style_underline As Integer = &H80

        left = ESC + "a" + Chr(0)
        center = ESC + "a" + Chr(1)
        right = ESC + "a" + Chr(2)
        paper_cut = GS + "VB" + Chr(0)
        ret = initialiser

        'parse the input text for special control commands 
        txt = txt.Replace(vbCr, "")
        ' Carriage returns are removed first so CRLF and LF input split alike. A trailing LF
        ' yields a final empty text line, which adds one more CRLF.
        data = txt.Split(vbLf)
        For i = 0 To data.Length - 1

            ' Only the command test uses the trimmed line. A control line needs a field after the
            ' bar, since d(1) is read directly.
            d = data(i).Trim().Split("|")

            If d(0) = "control" Then

                If d(1) = "logo" Then
                    ret = ret + logo
                End If

                If d(1) = "double_height" Then
                    fontHeight = True
                    style_sel = True
                End If

                If d(1) = "double_height_off" Then
                    fontHeight = False
                    style_sel = True
                End If

                If d(1) = "double_width" Then
                    fontWidth = True
                    style_sel = True
                End If

                If d(1) = "double_width_off" Then
                    fontWidth = False
                    style_sel = True
                End If

                If d(1) = "underline" Then
                    fontUnderline = True
                    style_sel = True
                End If

                If d(1) = "underline_off" Then
                    fontUnderline = False
                    style_sel = True
                End If

                If d(1) = "align_left" Then
                    ret = ret + left
                End If

                If d(1) = "align_center" Then
                    ret = ret + center
                End If

                If d(1) = "align_right" Then
                    ret = ret + right
                End If

                If d(1) = "full_cut" Then
                    ret = ret + paper_cut
                End If

                ' Once any style command is seen, style_sel stays True, so every later control
                ' line, align or cut included, resends ESC ! with the current flags. The byte sums
                ' the set bits: double height plus underline gives &H10 + &H80 = &H90.
                If style_sel Then
                    style_set = 0
                    If fontHeight Then
                        style_set = style_set + style_height
                    End If

                    If fontWidth Then
                        style_set = style_set + style_width
                    End If

                    If fontUnderline Then
                        style_set = style_set + style_underline
                    End If

                    ret = ret + ESC + "!" + Chr(style_set)

                End If

            Else

                ' Text lines are sent untrimmed, with æ, ø, å and their capitals replaced by
                ' single character codes.
                col = data(i)

                col = col.Replace("æ", Chr(145))
                col = col.Replace("ø", Chr(237))
                col = col.Replace("å", Chr(134))

                col = col.Replace("Æ", Chr(146))
                col = col.Replace("Ø", Chr(237))
                col = col.Replace("Å", Chr(143))

                ret = ret + col + vbCrLf
            End If
        Next

        ' The cut is appended even if the text already ended with a full_cut command.
        ret = ret + paper_cut
        ret = ret + vbCr

        Return ret
    End Function

#Region "Printer stuff"

    ''' <summary>
    ''' Spooler calls must run in order: open, start document, start page, write, end page, end
    ''' document, close. The first failure returns its error code; a started document is ended and
    ''' an open printer closed first.
    ''' </summary>
    Public Function PrintText(ByVal txt As String) As Integer
        Dim hPrinter As Integer 'Our printer object (long)
        Dim doc As DOCINFO
        Dim str As String
        Dim Length As Integer = 0

        doc = New DOCINFO()

        ' A form feed follows the final cut.
        str = ParsePosData(txt) + vbFormFeed

        doc.pDocName = "Ordrevindue" 'Name of document in spool queue
        doc.pDatatype = "RAW"        'RAW format (TEXT doesn't print Chr(12))
        doc.pOutputFile = Nothing    'Send to printer (don't print to file)

        If PrinterName = "" Then
            FindPosPrinter()
        End If

        'Get a handle to the printer
        If (Not GalreNia.OpenPrinter(PrinterName, hPrinter, 0)) Then
            ' Declare calls record the Win32 error, so Err.LastDllError holds the failure code.
            ' Nothing was opened yet, so nothing needs releasing.
            PrintText = Err.LastDllError
            Exit Function
        End If

        'Notify the spooler that we want to print
        'allows us to open a stream (buffer) to send the printer
        If (Not GalreNia.StartDocPrinter(hPrinter, 1, doc)) Then
            PrintText = Err.LastDllError
            GalreNia.ClosePrinter(hPrinter)
            Exit Function
        End If

        'Notify the spooler that we're sending a page
        If (Not GalreNia.StartPagePrinter(hPrinter)) Then
            PrintText = Err.LastDllError
            ' The document was started, so it is ended before the handle is closed.
            GalreNia.EndDocPrinter(hPrinter)
            GalreNia.ClosePrinter(hPrinter)
            Exit Function
        End If

        'Write data to buffer
        If (Not GalreNia.WritePrinter(hPrinter, System.Text.Encoding.Default.GetBytes(str), str.Length, Length)) Then
            PrintText = Err.LastDllError
            GalreNia.EndDocPrinter(hPrinter)
            GalreNia.ClosePrinter(hPrinter)
            Exit Function
        End If


        'End the page
        If (Not GalreNia.EndPagePrinter(hPrinter)) Then
            PrintText = Err.LastDllError
            GalreNia.EndDocPrinter(hPrinter)
            GalreNia.ClosePrinter(hPrinter)
            Exit Function
        End If

        'End the document 
        If (GalreNia.EndDocPrinter(hPrinter) = 0) Then
            PrintText = Err.LastDllError
            GalreNia.ClosePrinter(hPrinter)
            Exit Function
        End If

        If (Not GalreNia.ClosePrinter(hPrinter)) Then
            PrintText = Err.LastDllError
            Exit Function
        End If

        ' 0 means every spooler step succeeded, which is the value PrintPosData tests for.
        PrintText = 0

    End Function

#End Region


End Class
''' <summary>
''' Field order matches the level-1 document info layout that StartDocPrinter reads: name, output
''' file, data type.
''' </summary>
Public Structure DOCINFO
    Public pDocName As String
    Public pOutputFile As String
    Public pDatatype As String
End Structure
