''' <summary>
''' Checks the printer command text that ParsePosData builds from receipt text. Every result starts
''' with a reset and character table 0 and ends with a full cut and a CR. Lines that start with
''' "control|" become printer commands, and other lines are printed with CRLF and with Danish
''' letters mapped. The mode byte persists from one control line to the next.
''' </summary>
Public Class ParsePosDataTests

    Private Const ESC As String = ChrW(27)
    Private Const Start As String = ESC & "@" & ESC & "t" & ChrW(0)
    Private Const Cut As String = ChrW(29) & "VB" & ChrW(0)

    Private Shared Function Parse(ByVal text As String) As String
        Return New SolrizaPosPrint().ParsePosData(text)
    End Function

    <Fact>
    Public Sub StartsWithResetAndTableDropsCrKeepsSpacesAndEndsWithCut()
        Assert.Equal(Start & "  to  " & vbCrLf & "tre" & vbCrLf & Cut & vbCr, Parse("  to  " & vbCrLf & "tre"))
    End Sub

    <Theory>
    <InlineData("logo", "")>
    <InlineData("align_left", ESC & "a" & ChrW(0))>
    <InlineData("align_center", ESC & "a" & ChrW(1))>
    <InlineData("align_right", ESC & "a" & ChrW(2))>
    <InlineData("full_cut", Cut)>
    <InlineData("double_height", ESC & "!" & ChrW(&H10))>
    <InlineData("double_width", ESC & "!" & ChrW(&H20))>
    <InlineData("double_width_off", ESC & "!" & ChrW(0))>
    <InlineData(" control|underline_off ", ESC & "!" & ChrW(0))>
    Public Sub ControlWordsGiveTheirCommands(ByVal word As String, ByVal command As String)
        ' Words without "|" get the "control|" prefix, and the padded line shows that spaces
        ' around a control line are ignored.
        Dim line As String = If(word.Contains("|"), word, "control|" & word)
        Assert.Equal(Start & command & Cut & vbCr, Parse(line))
    End Sub

    <Fact>
    Public Sub ModeByteSumsTheFlagsAndIsResentByLaterControlLines()
        Dim lines As String = String.Join(vbLf, "control|double_height", "control|underline", "control|double_width", "control|double_height_off", "control|align_left")
        ' Traced: double height gives 0x10, underline adds 0x80 for 0x90, double width 0xB0,
        ' height off 0xA0. The align line then resends 0xA0.
        Dim expected As String = ESC & "!" & Chr(&H10) & ESC & "!" & Chr(&H90) & ESC & "!" & Chr(&HB0) & ESC & "!" & Chr(&HA0) & ESC & "a" & ChrW(0) & ESC & "!" & Chr(&HA0)
        Assert.Equal(Start & expected & Cut & vbCr, Parse(lines))
    End Sub

    <Fact>
    Public Sub DanishLettersAreMappedForCharacterTableZero()
        ' Both ø and Ø map to the same byte, 237.
        Assert.Equal(Start & Chr(145) & Chr(237) & Chr(134) & Chr(146) & Chr(237) & Chr(143) & vbCrLf & Cut & vbCr, Parse("æøåÆØÅ"))
    End Sub

End Class
