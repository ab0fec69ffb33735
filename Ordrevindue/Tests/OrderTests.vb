Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Each test runs the app against a local order server. It feeds the server order lines with Queue,
''' then checks the requests the client makes, the receipts in the spool folder and the rows written
''' to Data.mdb.
''' </summary>
Public Class OrderTests

    ''' <summary>
    ''' Pipe-separated order lines whose trailing fields are "#"-separated items. Order 1001 is a
    ''' delivery paid by online card and 1002 a pickup on credit, with the same phone number; the
    ''' database checks below tell these cases apart.
    ''' </summary>
    Private Const Order1001 As String = "NEW_ORDER|1001|2026-12-16 18:00|Søndergade|8000|11223344|delivery|online_dankort|Søren Sørensen|11223344|12|2#Pizza Margherita#79.00|1#Cola#20.50"
    Private Const Order1002 As String = "NEW_ORDER|1002|2026-12-16 18:10|Vestergade|8000|11223344|pickup|credit|Søren Sørensen|11223344|3|1#Calzone#89.50"
    ''' <summary>
    ''' Field initializers run before the constructor and before any RunningApp starts, so the app
    ''' reads these variables pointing at new empty folders. xUnit makes a new instance for each
    ''' test, so every test gets its own database folder and spool.
    ''' </summary>
    Private ReadOnly drive As String = RunningApp.NewFolder("OLEDB_DRIVE")
    Private ReadOnly spool As String = RunningApp.NewFolder("WINSPOOL_DIR")

    ''' <summary>
    ''' Settings persist between runs, so each test starts from this baseline, with the login the
    ''' server accepts. A test overrides single values before it starts the app.
    ''' </summary>
    Public Sub New()
        ' This folder must exist under the drive folder before the app writes Data.mdb into it.
        Directory.CreateDirectory(Path.Combine(drive, "Diamond", "Basic"))
        SaveSetting("Veldatec", "Settings", "Username", "pizza")
        SaveSetting("Veldatec", "Settings", "Password", "hemmelig")
        SaveSetting("Veldatec", "Settings", "PrintPort", "bonprint")
        SaveSetting("Veldatec", "Settings", "AutoConfirm", "false")
        SaveSetting("Veldatec", "Settings", "PrintCopy", "false")
        SaveSetting("Veldatec", "Settings", "Diamond", "true")
    End Sub

    Private Function Diamond(ByVal sql As String) As String
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(drive, "Diamond", "Basic", "Data.mdb"))
            connection.Open()
            Using reader As SqliteDataReader = New SqliteCommand(sql, connection).ExecuteReader()
                Dim rows As New List(Of String)
                While reader.Read()
                    ' Each row becomes its fields joined by "|". Invariant culture keeps decimals
                    ' as 20.5, which the expected strings assume.
                    rows.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader(i), CultureInfo.InvariantCulture))))
                End While
                ' Rows are joined by LF, so a query that returns no rows gives an empty string.
                Return String.Join(vbLf, rows)
            End Using
        End Using
    End Function

    Private Function Receipts() As Integer
        ' Each receipt starts with ESC @, so a file holding two receipts splits into three pieces
        ' and counts 2. The counts of all spool files are summed.
        Return Directory.GetFiles(spool).Sum(Function(printer) File.ReadAllText(printer, Text.Encoding.GetEncoding(1252)).Split({ChrW(27) & "@"}, StringSplitOptions.None).Length - 1)
    End Function

    ''' <summary>
    ''' The reject dialog's buttons close Form.ActiveForm: the user clicks once the dialog has the focus.
    ''' </summary>
    Private Shared Function RejectReasonDialog() As RejectReason
        Dim reason As RejectReason = RunningApp.OpenForm("RejectReason")
        ' Until the dialog is the active form, a click on its buttons would close some other form.
        RunningApp.WaitFor(Function() Form.ActiveForm Is reason)
        Return reason
    End Function

    <Fact>
    Public Sub WrongLoginShowsTheSettingsPageAndTheRightOneConnects()
        SaveSetting("Veldatec", "Settings", "Password", "forkert")
        Using server As New ShopServer, app As New RunningApp
            ' A refused login must both set this status text and show the settings panel.
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.sbState.Text = "Fejl i brugernavn eller password" AndAlso app.Form.panelSettings.Visible))
            ' Typing the right password is enough to reconnect; nothing else is clicked.
            app.Ui(Sub() app.Form.tbPassword.Text = "hemmelig")
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.sbState.Text) = "Forbundet...", 30)
        End Using
    End Sub

    <Fact>
    Public Sub AutoConfirmedOrdersGoToDiamondBasicAndThePrinterAndMessagesSkipDiamond()
        SaveSetting("Veldatec", "Settings", "AutoConfirm", "true")
        SaveSetting("Veldatec", "Settings", "PrintCopy", "true")
        Using server As New ShopServer, app As New RunningApp
            server.Queue(Order1001)
            server.WaitUntilAsked("do=CONFIRM_ORDER&id=1001&")
            ' With the copy setting each order prints two receipts: 1001 gives 2 and 1002 raises
            ' the count to 4. The message line adds only 1, to reach 5.
            RunningApp.WaitFor(Function() Receipts() = 2)
            server.Queue(Order1002)
            RunningApp.WaitFor(Function() Receipts() = 4, 30)
            server.Queue("NEW_ORDER|MESSAGE_7|2026-12-16 18:20")
            RunningApp.WaitFor(Function() Receipts() = 5, 30)
            ' A message is still confirmed with auto-confirm off, as the wait below requires.
            app.Ui(Sub() app.Form.cbAutoConfirm.Checked = False)
            server.Queue("NEW_ORDER|MESSAGE_8|2026-12-16 18:30")
            server.WaitUntilAsked("do=CONFIRM_ORDER&id=MESSAGE_8&")
        End Using
        ' There is one customer row for the shared phone number, and it holds the later order's
        ' data.
        Assert.Equal("11223344|11223344|Søren Sørensen|Vestergade|3|8000", Diamond("SELECT * FROM T_Kunde"))
        ' Only the delivery order gets a route row.
        Assert.Equal("Søndergade|8000|1|0|Online", Diamond("SELECT Adresse, Postnr, Tilrute, Erkørt, Online FROM T_Rute"))
        ' The card payment fills the Dankort column and the credit order the KontoSalg column.
        ' Neither message line reaches T_Salg.
        Assert.Equal("1001.1|Pizza Margherita|79|79|79|0|0" & vbLf & "1001.1|Cola|20.5|20.5|20.5|0|0" & vbLf & "1002.1|Calzone|89.5|89.5|0|0|89.5",
                     Diamond("SELECT ID, Varenavn, Salgspris, Beløb, Dankort, IntKreditkort, KontoSalg FROM T_Salg"))
    End Sub

    <Fact>
    Public Sub PopUpConfirmsRejectsWithAReasonAndShowsTheOrder()
        Using server As New ShopServer, app As New RunningApp
            app.Ui(Sub() app.Form.MenuItem1.PerformClick())
            ' Closing the main form only hides it, as the Visible wait shows, and new orders then
            ' arrive as NewOrder pop-ups.
            app.Ui(Sub() app.Form.Close())
            RunningApp.WaitFor(Function() Not app.Ui(Function() app.Form.Visible))
            server.Queue(Order1001)
            ' On the pop-up, Button1 confirms, Button2 asks for a reject reason and Button3 shows
            ' the order.
            RunningApp.Click(CType(RunningApp.OpenForm("NewOrder"), NewOrder).Button1)
            server.WaitUntilAsked("do=CONFIRM_ORDER&id=1001&")

            server.Queue(Order1002)
            Dim popUp As NewOrder = RunningApp.OpenForm("NewOrder")
            RunningApp.Click(popUp.Button2)
            Dim reason As RejectReason = RejectReasonDialog()
            ' With an empty reason the dialog's Button1 leaves the dialog open.
            RunningApp.Click(reason.Button1)
            Assert.True(app.Ui(Function() reason.Visible))
            app.Ui(Sub() reason.tbRejectReason.Text = "Fortrudt")
            ' Button2 closes the dialog without rejecting, and the pop-up stays open.
            RunningApp.Click(reason.Button2)
            RunningApp.WaitFor(Function() Not app.Ui(Function() reason.Visible))
            Assert.True(app.Ui(Function() popUp.Visible))
            RunningApp.Click(popUp.Button2)
            reason = RejectReasonDialog()
            app.Ui(Sub() reason.tbRejectReason.Text = "Ovnen er i stykker")
            RunningApp.Click(reason.Button1)
            server.WaitUntilAsked("do=REJECT_ORDER&id=1002&message=Ovnen er i stykker")

            ' "1001" occurs only once in the line, as its id, so this queues the same order as
            ' 1003.
            server.Queue(Order1001.Replace("1001", "1003"))
            RunningApp.Click(CType(RunningApp.OpenForm("NewOrder"), NewOrder).Button3)
            ' The order is shown on the main form unconfirmed, so btConfirm is enabled.
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.panelOrder.Visible AndAlso app.Form.btConfirm.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub OnTheOrderPageAnOrderRejectedAgainGetsTheLastReason()
        Using server As New ShopServer, app As New RunningApp
            app.Ui(Sub() app.Form.MenuItem1.PerformClick())
            server.Queue(Order1002)
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.btReject.Enabled))
            RunningApp.Click(app.Form.btReject)
            Dim reason As RejectReason = RejectReasonDialog()
            app.Ui(Sub() reason.tbRejectReason.Text = "Vi har lukket")
            RunningApp.Click(reason.Button1)
            server.WaitUntilAsked("do=REJECT_ORDER&id=1002&message=Vi har lukket")
            ' After the reject, the order browser moves to the order state page.
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.wbOrder.Url.Query.Contains("page=order_state")))

            server.Queue(Order1002)
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.btReject.Enabled))
            ' No dialog opens this time: the reject reuses the last reason, so the same request is
            ' seen a second time.
            RunningApp.Click(app.Form.btReject)
            server.WaitUntilAsked("do=REJECT_ORDER&id=1002&message=Vi har lukket", 2)
        End Using
    End Sub

    <Fact>
    Public Sub DeletedOrderLeavesDiamondBasicAndEveryDeletionIsAcknowledged()
        SaveSetting("Veldatec", "Settings", "AutoConfirm", "true")
        Using server As New ShopServer, app As New RunningApp
            server.Queue(Order1001)
            ' This request for 1001 shows that the auto-confirmed order reached the database, with
            ' its two T_Salg rows.
            server.WaitUntilAsked("page=order2bon_2&id=1001&")
            ' An id carrying SQL text is acknowledged with that exact text but deletes nothing, so
            ' both rows stay.
            server.Queue("DELETE_ORDER|1001 OR 1=1")
            server.WaitUntilAsked("do=DELETE_OK&id=1001 OR 1=1&")
            Assert.Equal("2", Diamond("SELECT COUNT(*) FROM T_Salg"))
            server.Queue("DELETE_ORDER|1001")
            server.WaitUntilAsked("do=DELETE_OK&id=1001&")
            Assert.Equal("0", Diamond("SELECT COUNT(*) FROM T_Salg"))
        End Using
    End Sub

    <Fact>
    Public Sub WhileAnOrderIsOpenTheClientPingsAndNoticesTheServerIsGone()
        Using server As New ShopServer, app As New RunningApp
            app.Ui(Sub() app.Form.MenuItem1.PerformClick())
            server.Queue(Order1001)
            server.WaitUntilAsked("do=PING&")
            ' ShopServer's Dispose skips Kill once the process has exited, so the Using block can
            ' dispose the server again.
            server.Dispose()
            RunningApp.WaitFor(Function() app.Ui(Function() app.Form.sbState.Text) = "Ingen forbindelse til server", 30)
        End Using
    End Sub

    <Fact>
    Public Sub WebMenuItemsOpenTheirPortalPageInTheWebPanel()
        ' Menu lines are separated by CR. A level-0 line makes a top item, and a level-1 line
        ' makes an entry under the item above it.
        Using server As New ShopServer("0|Pizzeria" & vbCr & "1|Menukort|menukort" & vbCr & "0|Statistik|statistik"), app As New RunningApp
            app.Ui(Sub() app.Form.MenuItem1.PerformClick())
            Dim menu As Func(Of String) = Function() String.Join(",", app.Form.msTop.Items.OfType(Of ToolStripMenuItem).Where(Function(i) i.Available).Select(Function(i) i.Text & String.Concat(i.DropDownItems.OfType(Of ToolStripItem).Select(Function(d) "/" & d.Text))))
            RunningApp.WaitFor(Function() app.Ui(menu) = "Ordrevindue/Start/Indstillinger/Log/Afslut,Pizzeria/Menukort,Statistik", 30)
            app.Ui(Sub() app.Form.msTop.Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Text = "Pizzeria" AndAlso i.Available).DropDownItems(0).PerformClick())
            ' The entry's third field becomes the do parameter of the pizzeria2 page.
            server.WaitUntilAsked("page=pizzeria2&do=menukort&")
            Assert.True(app.Ui(Function() app.Form.panelWeb.Visible))
        End Using
    End Sub

End Class
