''' <summary>
''' These are Win32 spooler entry points used by PrintText, declared with the ANSI ("A") names. An
''' ANSI Declare sends each string character as one byte in the system code page. WritePrinter takes
''' its data as those bytes, since Mono ends a string at its first NUL; buf is the string's length.
''' EndDocPrinter returns its BOOL as Integer, so callers test it against 0.
''' </summary>
Public Class GalreNia

    'OpenPrinter : Verify a specified printer name
    Declare Function OpenPrinter Lib "winspool.drv" _
              Alias "OpenPrinterA" _
              (ByVal pPrinterName As String, _
               ByRef phPrinter As Integer, _
               ByVal pDefault As Integer) As Boolean


    'ClosePrinter : Close the handle to the printer object
    Declare Function ClosePrinter Lib "winspool.drv" _
              (ByVal hPrinter As Integer) As Boolean

    'StartDocPrinter: Notify the spooler that a document is being sent
    '                 to the printer. Level should be set to 1
    Declare Function StartDocPrinter Lib "winspool.drv" _
              Alias "StartDocPrinterA" _
              (ByVal hPrinter As Integer, _
               ByVal Level As Integer, _
               ByRef pDocInfo As DOCINFO) As Boolean

    'StartPagePrinter : Notify the spooler that page is being sent to
    '                   the printer.
    Declare Function StartPagePrinter Lib "winspool.drv" _
                (ByVal hPrinter As Integer) As Boolean

    'WritePrinter  : Write binary data/test to a spooled printer
    Declare Function WritePrinter Lib "winspool.drv" _
              (ByVal hPrinter As Integer, _
               ByVal data As Byte(), _
               ByVal buf As Integer, _
               ByRef pcWritten As Integer) As Boolean

    'EndPagePrinter: Notify the spooler that the page is complete.
    Declare Function EndPagePrinter Lib "winspool.drv" _
              (ByVal hPrinter As Integer) As Boolean

    'EndDocPrinter : Notify the spooler that the document is complete.
    Declare Function EndDocPrinter Lib "winspool.drv" _
              (ByVal hPrinter As Integer) As Integer

End Class
