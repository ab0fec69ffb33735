Imports System.Data.OleDb
Imports System.Threading
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Deployment.Application
Imports System.Text.RegularExpressions

Public Class Form1

    ' Variabler 
    Private add_log_file As String
    Private diamond_conn As New OleDbConnection
    Private diamond_cmd As New OleDbCommand
    Private program_version As String = "3.26"
    Private SolrizaJS As New SolrizaJavascript()
    Private CurrentPanel As String = ""
    Private AllowEndProgram As Boolean = False
    Private thread_veldatec As Thread
    Private thread_updates As Thread
    Private state As String = "DISCONNECTED"
    Private state_text As String = "Starter..."
    Private current_order_data() As String = {}
    Private last_confirm_order As String = ""
    Private last_reject_order As String = ""
    Private last_reject_reason As String = ""
    Private my_log As String = ""
    Private my_log_lock As New Object
    Private timeoutServer As Integer = 0
    Private timeoutSerialPort As Integer = 0
    Private TimerOrderCount As Integer = 0
    Private menuData As String = ""
    Private taskbar_balloon As NotifyBalloon
    Private restart_the_app As Boolean = False
    Private settings_is_loaded As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ManuelClose()
        If MsgBox("Afslut Ordrevinduet nu?" & vbCrLf & "Bemærk: Du kan ikke modtage bestillinger, hvis du afslutter ordre vinduet !", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            AllowEndProgram = True
            Me.Close()
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Tillad ikke Ordrevindue at blive lukket
        If Not e.CloseReason = CloseReason.WindowsShutDown And AllowEndProgram = False Then
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
        Else
            ' Luk Ordrevindue og child vinduer

            end_program()

        End If

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Lav variable med sti til add_log_file
        add_log_file = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\OrdrevindueLog.txt"

        ' Vis Ordrevindue version
        Me.taskbar.Text = "Ordrevindue " & program_version & " - Klik for at vise ordrevinduet"
        Me.taskbar.Visible = True
        taskbar_balloon = New NotifyBalloon

        show_info("Starter Ordrevindue - Version " & program_version & "...")

        ' Lav liste med tilgængelige COM og BTH serial porte
        Try
            Dim COMlist As String() = SerialPort.GetPortNames()
            For Each comport As String In COMlist
                cbPrintPort.Items.Add(comport)
            Next comport
        Catch Ex As Exception
            add_log("EXCEPTION", Ex.Message)
        End Try

        ' Load settings
        load_settings()

        ' Vis Ordrevindue versionsnummer i titellinien
        Me.Text = Me.Text & " - Version " & program_version

        ' Opdatér log
        add_log("CLIENT", "Starter " & Me.Text & "...")

        ' Skjul Ordrevindue
        Me.Hide()

        ' Opsæt Diamond Basic forbindelsesstreng
        diamond_conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\Diamond\Basic\Data.mdb"

        ' Start optjekning for updates
        thread_updates = New Thread(AddressOf Thread_Check_For_Updates)
        thread_updates.IsBackground = True
        thread_updates.Start()

        ' Lav thread til kontakt med internet app server
        thread_veldatec = New Threading.Thread(AddressOf Me.sub_thread_veldatec)

        ' Sæt timeout for internet til 60 sekunder
        timeoutServer = 60

        ' Lad javascript på siderne udskrive bon
        Me.wbOrder.ObjectForScripting = SolrizaJS
        Me.wbWeb.ObjectForScripting = SolrizaJS

        ' Navigate til order_state
        Me.wbOrder.Navigate("http://portal.example/?module=Veldatec_dk&page=order_state&username=" & Uri.EscapeDataString(Me.tbUsername.Text) & "&password=" & Uri.EscapeDataString(Me.tbPassword.Text) & "&version=" & program_version)

        ' Hent menu data
        menuData = GetSetting("Veldatec", "Settings", "Menu", "0|Indlæser menu for første gang...")

    End Sub

    Private Sub load_settings()
        Try

            ' Load username
            tbUsername.Text = GetSetting("Veldatec", "Settings", "Username", "")

            ' Load password
            tbPassword.Text = GetSetting("Veldatec", "Settings", "Password", "")

            ' Load AutoConfirm
            cbAutoConfirm.Checked = (GetSetting("Veldatec", "Settings", "AutoConfirm", "false") = "true")

            ' Load PrintPort
            cbPrintPort.Text = GetSetting("Veldatec", "Settings", "PrintPort", "")
            If cbPrintPort.Text = "" Then
                If GetSetting("Veldatec", "Settings", "BonPrint", "false") = "true" Then
                    cbPrintPort.Text = "bonprint"
                Else
                    cbPrintPort.Text = "standard"
                End If
            End If

            ' Load UdskrivKopi
            cbUdskrivKopi.Checked = (GetSetting("Veldatec", "Settings", "PrintCopy", "false") = "true")

            ' Load Diamond
            cbDiamond.Checked = (GetSetting("Veldatec", "Settings", "Diamond", "true") = "true")

            ' Load Sound
            cbSound.Checked = (GetSetting("Veldatec", "Settings", "Sound", "true") = "true")

            ' Load AutoStart
            cbAutoStart.Checked = (GetSetting("Veldatec", "Settings", "AutoStart", "true") = "true")
            UpdateAutoStart()

        Catch ex As Exception

            add_log("EXCEPTION", ex.Message)

        End Try

        settings_is_loaded = True

    End Sub

    Private Sub save_settings()
        If settings_is_loaded Then
            Try

                ' Save username
                SaveSetting("Veldatec", "Settings", "Username", Me.tbUsername.Text)

                ' Save password
                SaveSetting("Veldatec", "Settings", "Password", Me.tbPassword.Text)

                ' Save AutoConfirm
                If Me.cbAutoConfirm.Checked Then
                    SaveSetting("Veldatec", "Settings", "AutoConfirm", "true")
                Else
                    SaveSetting("Veldatec", "Settings", "AutoConfirm", "false")
                End If

                ' Save PrintPort
                SaveSetting("Veldatec", "Settings", "PrintPort", Me.cbPrintPort.Text)

                ' Save PrintCopy
                If Me.cbUdskrivKopi.Checked Then
                    SaveSetting("Veldatec", "Settings", "PrintCopy", "true")
                Else
                    SaveSetting("Veldatec", "Settings", "PrintCopy", "false")
                End If

                ' Save Diamond
                If Me.cbDiamond.Checked Then
                    SaveSetting("Veldatec", "Settings", "Diamond", "true")
                Else
                    SaveSetting("Veldatec", "Settings", "Diamond", "false")
                End If

                ' Save Sound
                If Me.cbSound.Checked Then
                    SaveSetting("Veldatec", "Settings", "Sound", "true")
                Else
                    SaveSetting("Veldatec", "Settings", "Sound", "false")
                End If

                ' Save AutoStart
                If Me.cbAutoStart.Checked Then
                    SaveSetting("Veldatec", "Settings", "AutoStart", "true")
                Else
                    SaveSetting("Veldatec", "Settings", "AutoStart", "false")
                End If
                UpdateAutoStart()

            Catch ex As Exception

                add_log("EXCEPTION", ex.Message)

            End Try
        End If

    End Sub

    Private Function server_request(ByVal do_ As String, ByVal id As String, ByVal message As String) As Array
        ' Lav server request

        ' Definer variable, der skal bruges af function
        Dim response() As String = {"", "", ""}
        Dim response_original As String
        Dim page As New System.Net.WebClient

        ' Kald veldatec.dk internet app
        Try

            ' Lav og kald URL
            Dim url As String = "http://orders.example/?username=" & Uri.EscapeDataString(Me.tbUsername.Text) & "&password=" & Uri.EscapeDataString(Me.tbPassword.Text) & "&do=" & do_ & "&id=" & Uri.EscapeDataString(id) & "&message=" & Uri.EscapeDataString(message)
            Dim requestUri As New Uri(url)
            response_original = page.DownloadString(requestUri)

            ' Forbindelse fungerer, så sæt status
            If state <> "WORKING" Then
                state = "CONNECTED"
            End If

            ' Del response op i array 
            response = response_original.Split("|")

        Catch ex As Exception

            add_log("EXCEPTION", ex.Message)

            state = "NOT_CONNECTED"

        End Try

        ' Ryd op
        page = Nothing

        ' Returner response
        Return (response)

    End Function

    Private Sub sub_thread_veldatec()
        ' Denne sub kører som en separat tråd, og forespørger på om der er nye ordre
        ' Gem server_request resultat
        Dim response As Array
        Dim msg As String = ""

        ' Tjek veldatec
        Do

            ' Tjek at settings er hentet ind
            If settings_is_loaded Then

                ' Tjek om vi allerede arbejder på en ordre
                If state <> "WORKING" Then

                    ' Ikke så lav brugeraktion, så hent evt. nye ordre siden sidst
                    add_log("STATE", state)
                    add_log("CLIENT", "NOTIFY")
                    response = server_request("NOTIFY", "", "")
                    If response(0) = "" Then

                        ' Kunne ikke komme i forbindelse til internet
                        state_text = "Ingen forbindelse..."
                        state = "NOT_CONNECTED"

                    Else

                        ' Modtog svar fra hjemmeside
                        add_log("SERVER", response(0))

                        ' Tjek svar
                        If response(0) = "OK" Then

                            ' Forbindelse til server OK
                            state = "CONNECTED"
                            msg = "Forbundet..."

                        ElseIf response(0) = "WRONG_USERNAME_OR_PASSWORD" Then

                            ' Brugernavn eller password er forkert
                            state = response(0)
                            msg = "Fejl i brugernavn eller password"
                            show_main_form("settings")
                            Thread.Sleep(5000)

                        ElseIf response(0) = "NEW_ORDER" And response.Length >= 2 Then

                            ' Vis ny ordre

                            ' Vis information
                            new_order(response)

                            If current_order_data(1).StartsWith("MESSAGE_") Then
                                msg = "Besked " & response(1) & " modtaget..."
                            Else
                                msg = "Bestillingsnr. " & response(1) & " modtaget..."
                            End If
                            state = "WORKING"

                        ElseIf response(0) = "DELETE_ORDER" And response.Length >= 2 Then

                            ' Slet bestilling

                            ' Slet ordre fra Diamond Basic
                            If cbDiamond.Checked Then
                                Try

                                    ' Egen forbindelse, da main thread bruger diamond_conn og diamond_cmd, når en ordre bekræftes
                                    Dim diamond_conn As New OleDbConnection With {.ConnectionString = Me.diamond_conn.ConnectionString}
                                    Dim diamond_cmd As New OleDbCommand

                                    ' Opret forbindelse til Diamond Basic
                                    Try
                                        diamond_conn.Open()
                                    Catch ex As Exception
                                        ' Ved ikke hvad vi gør med denne fejl - det er svært at gøre noget, hvis Diamond Basic ikke kan tilslutte...
                                        add_log("EXCEPTION", ex.Message)
                                    End Try

                                    ' Lav og execute SQL kommando til opdatering Diamond Basic
                                    diamond_cmd.Connection = diamond_conn

                                    ' Slet Ordrer
                                    If Not Regex.IsMatch(CStr(response(1)), "^-?[0-9]*$") Then
                                        Throw New FormatException("Ugyldigt bestillingsnr.")
                                    End If
                                    diamond_cmd.CommandText = "DELETE FROM T_Salg WHERE ID = " & response(1) & ".1"
                                    diamond_cmd.ExecuteNonQuery()

                                    add_log("CLIENT", "Bestillingsnr. " & response(1) & " slettet fra Diamond Basic")

                                    ' Luk forbindelse til Diamond Basic
                                    diamond_conn.Close()

                                Catch ex As Exception

                                    ' Fejl under sletning af ordre fra Diamond Basic
                                    add_log("CLIENT", "Kunne ikke slette bestillingsnr. " & response(1) & " fra Diamond Basic")
                                    add_log("EXCEPTION", ex.Message)

                                End Try

                            End If

                            ' Bestillingen er nu slettet, så vi siger OK!
                            server_request("DELETE_OK", response(1), "")
                            add_log("CLIENT", "DELETE_OK|" & response(1) & "|")

                        End If

                        If msg <> "" Then
                            state_text = msg
                        End If

                    End If

                Else

                    ' Ordre allerede sat i gang, så vi tjekker bare om serveren er der endnu
                    response = server_request("PING", "", "")
                    add_log("CLIENT", "PING")
                    If response(0) <> "OK" Then
                        state_text = "Ingen forbindelse til server"
                        state = "DISCONNECTED"
                        add_log("CLIENT", "Mistet forbindelse til server")
                    Else
                        add_log("SERVER", "OK")
                    End If
                    Thread.Sleep(5000)

                End If

            End If

            ' Vent 1 sekund
            Thread.Sleep(1000)

            ' Nulstil timeoutServer
            timeoutServer = 0

        Loop

    End Sub

    Public Sub add_log(ByVal from As String, ByVal txt As String)

        ' Gør console glad
        Console.WriteLine(from & ": " & txt)

        ' Tilføj nye log text - SyncLock, da add_log kaldes fra flere threads
        SyncLock my_log_lock
            Me.my_log = Now.ToString & " - " & from & ": " & txt & vbNewLine & my_log

            ' Trim length af log
            If Len(my_log) > 1500 Then
                Dim tmp As Integer = InStr(1500, my_log, vbNewLine, CompareMethod.Text)
                If tmp > 0 Then
                    my_log = my_log.Substring(0, tmp - 1)
                End If

            End If
        End SyncLock

        ' Opdatér log tektboks
        Me.timerLogUpdate.Enabled = True

    End Sub

    Private Sub timerLogUpdate_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timerLogUpdate.Elapsed
        Me.tbLog.Text = my_log
        Me.timerLogUpdate.Enabled = False
    End Sub

    Private Sub show_info(ByVal info_text As String)

        ' Vis statusbal text

        If info_text <> "" Then
            NotifyBalloon.Show(Me.taskbar, Me.Text, info_text, NotifyBalloon.BalloonMessageType.Info, 5000)
        End If
    End Sub

    Private Sub new_order(ByVal order_data As Array)
        ' Vis ny besked i webbrowser og vis Ordrevindue, hvis det er nødvendigt
        Try
            ' Invoke, da sub er kaldt fra en anden thread og webbrowseren hører til main thread
            If Me.InvokeRequired Then
                Me.Invoke(New Action(Of Array)(AddressOf new_order), New Object() {order_data})
                Exit Sub
            End If

            ' Navigate
            Me.current_order_data = order_data
            Dim orderUri As New Uri("http://portal.example/?module=Veldatec_dk&page=order2html&id=" & order_data(1) & "&timestamp=" & order_data(2))
            If Not wbOrder.Url.ToString = orderUri.ToString Then
                Me.wbOrder.Navigate(orderUri)
            End If

        Catch ex As Exception
            add_log("EXCEPTION", ex.Message)
        End Try
    End Sub

    Private Sub ShowPanel(ByVal p As String)

        ' Gem current panel
        If p <> "order" Then
            Me.CurrentPanel = p
        End If

        ' Skjul paneler
        If p <> "log" Then
            Me.panelLog.Visible = False
        End If
        If p <> "order" Then
            Me.panelOrder.Visible = False
        End If
        If p <> "settings" Then
            Me.panelSettings.Visible = False
        End If
        If p <> "web" Then
            Me.panelWeb.Visible = False
        End If

        ' Vis panel
        If p = "log" Then
            Me.panelLog.Visible = True
            Me.panelLog.Dock = DockStyle.Fill
        ElseIf p = "order" Then
            Me.panelOrder.Visible = True
            Me.panelOrder.Dock = DockStyle.Fill
        ElseIf p = "settings" Then
            Me.panelSettings.Visible = True
            Me.panelSettings.Dock = DockStyle.Fill
        ElseIf p = "web" Then
            Me.panelWeb.Visible = True
            Me.panelWeb.Dock = DockStyle.Fill
        End If

    End Sub


    Private Sub webOrderLoaded()

        ' Har vi en ordre?
        If IsArray(current_order_data) And current_order_data.Length > 2 Then

            ' Skal ordre accepteres automatisk?
            If cbAutoConfirm.Checked Or current_order_data(1).StartsWith("MESSAGE_") Then

                ' Accepter automatisk
                If current_order_data(1).StartsWith("MESSAGE_") Then
                    show_info("Besked " & current_order_data(1) & " modtaget...")
                Else
                    show_info("Bestillingsnr. " & current_order_data(1) & " automatisk bekræftet...")
                End If
                btConfirm_Click(Me, New System.EventArgs())


                ' Timer til lydsignal
                TimerOrderCount = 0
                TimerOrder.Enabled = True

            Else
                ' Skal vi ikke acceptere bestillingen automatisk, så:

                ' Enable knapperne
                btConfirm.Enabled = True
                btReject.Enabled = True

                ' Vis panel
                ShowPanel("order")

                ' Vis ordrevindue, hvis det er nødvendigt
                If Me.Visible = False Then

                    Dim newOrderDialog As New NewOrder
                    newOrderDialog.ShowDialog()

                    If newOrderDialog.return_value = "confirm" Then

                        ' Clicked Confirm
                        btConfirm_Click(Me, New System.EventArgs())

                    ElseIf newOrderDialog.return_value = "reject" Then

                        ' Clicked reject, så det skal gøres nu...

                        ' Afvis ordre
                        Dim response As Array = server_request("REJECT_ORDER", current_order_data(1), newOrderDialog.reject_reason)
                        add_log("CLIENT", "REJECT_ORDER|" & current_order_data(1) & "|" & newOrderDialog.reject_reason)
                        If response(0) = "REJECT_OK" Then
                            state_text = "Bestillingsnr. " & current_order_data(1) & " afvist..."
                            add_log("SERVER", "REJECT_OK")
                            state = "OK"
                        Else
                            state_text = "Kunne ikke afvise bestillingsnr. " & current_order_data(1) & "..."
                            add_log("CLIENT", "Kunne ikke afvise bestillingsnr. " & current_order_data(1) & " (" & response(0) & ")")
                        End If

                        ' Slet current_order_data og navigate tilbage til order_state
                        current_order_data = {}
                        Me.wbOrder.Navigate("http://portal.example/?module=Veldatec_dk&page=order_state&username=" & Uri.EscapeDataString(Me.tbUsername.Text) & "&password=" & Uri.EscapeDataString(Me.tbPassword.Text) & "&version=" & program_version)

                    Else

                        ' Ikke nogle brugere tilgængeligt, så der skal handles her...
                        show_main_form("order")
                    End If

                    newOrderDialog.Dispose()

                Else

                    ' Der er en bruger tilgængelig, så der skal der handlens, så ordrevindue skal i fokus
                    Me.Focus()

                End If

            End If
        End If
    End Sub

    Private Sub btConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btConfirm.Click

        ' Lås knapper
        Me.btConfirm.Enabled = False
        Me.btReject.Enabled = False
        state_text = "Bestillingsnr. " & current_order_data(1) & " bekræftet..."

        ' Bekræft ordre
        Dim response As Array = server_request("CONFIRM_ORDER", current_order_data(1), "")
        add_log("CLIENT", "CONFIRM_ORDER|" & current_order_data(1))
        If response(0) = "CONFIRM_OK" Then

            ' Ordre bekræftet
            add_log("SERVER", "CONFIRM_OK")
            state = "OK"

            ' Er bekræftet ordre en besked?
            If Not current_order_data(1).StartsWith("MESSAGE_") And Me.cbDiamond.Checked Then

                ' Overfør ordre til Diamond Basic
                Try

                    ' Opret forbindelse til Diamond Basic
                    Try
                        diamond_conn.Open()
                    Catch ex As Exception
                        ' Ved ikke hvad vi gør med denne fejl - det er svært at gøre noget, hvis Diamond Basic ikke kan tilslutte...
                        add_log("EXCEPTION", ex.Message)
                    End Try

                    ' Lav og execute SQL kommando til opdatering Diamond Basic
                    diamond_cmd.Connection = diamond_conn

                    ' Fjern ' fra addresse og by
                    Dim Adresse As String = Me.current_order_data(3).Replace("'", "")
                    Dim Postnr As String = Me.current_order_data(4).Replace("'", "")
                    Dim Kundenr As String = Me.current_order_data(5).Replace("'", "")
                    Dim Navn As String = Me.current_order_data(8).Replace("'", "")
                    Dim Telefonnr As String = Me.current_order_data(9).Replace("'", "")
                    Dim Nr As String = Me.current_order_data(10).Replace("'", "")

                    ' Sæt ukendt kunde til 00000000
                    If Kundenr = "" Then
                        Kundenr = Telefonnr
                    End If
                    If Telefonnr = "" Then
                        Telefonnr = Kundenr
                    End If
                    If Kundenr = "" Then
                        Kundenr = "00000000"
                    End If
                    If Telefonnr = "" Then
                        Telefonnr = "00000000"
                    End If

                    ' Opdater kunderegistret
                    diamond_cmd.CommandText = "SELECT Kundenr FROM T_Kunde WHERE Kundenr = '" & Kundenr & "'"
                    Dim myReader As OleDbDataReader = diamond_cmd.ExecuteReader
                    If myReader.Read Then
                        ' Opdatér kunde
                        myReader.Close()
                        diamond_cmd.CommandText = "UPDATE T_Kunde SET Mobilnr = '" & Telefonnr & "', Navn = '" & Navn & "', Adresse = '" & Adresse & "', Nr = '" & Nr & "', Postnr = '" & Postnr & "' WHERE Kundenr = '" & Kundenr & "'"
                        diamond_cmd.ExecuteNonQuery()
                    Else
                        ' Tilføj kunde
                        myReader.Close()
                        diamond_cmd.CommandText = "INSERT INTO T_Kunde (Kundenr, Mobilnr, Navn, Adresse, Nr, Postnr) VALUES ('" & Kundenr & "', '" & Telefonnr & "', '" & Navn & "', '" & Adresse & "', '" & Nr & "', '" & Postnr & "' )"
                        diamond_cmd.ExecuteNonQuery()
                    End If

                    ' Opdater rute
                    Dim varekode As String = ""
                    If current_order_data(6) = "delivery" Then
                        varekode = "Udbringning"

                        ' Tilføj rute kommando
                        Try

                            ' Lav og execute SQL kommando til opdatering Diamond Basic
                            diamond_cmd.CommandText = "INSERT INTO T_Rute (Adresse, Postnr, Tilrute, Erkørt, Dato, Online) VALUES ('" & Adresse & "', '" & Postnr & "', '1', '0', NOW(), 'Online')"
                            diamond_cmd.ExecuteNonQuery()

                            add_log("CLIENT", "Rute tilføjet til Diamond Basic " & current_order_data(1))

                        Catch ex As Exception

                            ' Fejl under overførsel af ordre til Diamond Basic
                            add_log("CLIENT", "Kunne ikke overføre rute til Diamond Basic " & current_order_data(1))
                            add_log("EXCEPTION", ex.Message)

                        End Try

                    Else
                        varekode = "Afhentning"
                    End If

                    ' Holder styr på priser
                    Dim prisKort As Double = 0
                    Dim prisKontant As Double = 0
                    Dim prisKredit As Double = 0

                    ' Lav pizza, sodavand, osv
                    Dim varenr As String
                    Dim antal As String
                    Dim item As Array
                    For i = 11 To current_order_data.Length - 1
                        item = current_order_data(i).Split("#")
                        If item.Length = 3 Then

                            ' Sæt default tal og pris
                            If item(0).ToString = "" Then
                                item(0) = "-"
                            End If
                            If item(1).ToString = "" Then
                                item(1) = "-"
                            End If
                            If item(2).ToString = "" Then
                                item(2) = "0.00"
                            End If

                            ' Gem Kort, kontant og kreditkort betalinger
                            If current_order_data(7) = "online_dankort" Then
                                prisKort = CDbl(item(2).ToString.Replace(".", ","))
                            ElseIf current_order_data(7) = "credit" Then
                                prisKredit = CDbl(item(2).ToString.Replace(".", ","))
                            ElseIf current_order_data(7) <> "cash" Then
                                prisKontant = CDbl(item(2).ToString.Replace(".", ","))
                            End If

                            ' Tilføj pizza, sodavand, osv til Diamond Basic

                            ' Hent pris og antal ud
                            antal = item(0).ToString.Replace("'", "")
                            If antal = "" Then
                                antal = "-"
                            End If
                            varenr = item(1).ToString.Replace("'", "")
                            If varenr = "" Then
                                varenr = "-"
                            End If

                            ' Lav SQL kommando til tilføjelse af varer i T_Salg
                            diamond_cmd.CommandText = "INSERT INTO T_Salg (ID, Log, Dato, Varenr, Varenavn, Antal, Salgspris, Beløb, Dankort, IntKreditkort, KontoSalg, Varekode, Medarbejder, Kunde, Bonnr, Mobilnr) VALUES ('" & current_order_data(1).Replace("'", "") & ",1', '" & varekode & "', NOW(), '" & antal & "', '" & varenr & "', '1', '" & CDbl(item(2).ToString.Replace(".", ",")) & "', '" & CDbl(item(2).ToString.Replace(".", ",")) & "', '" & prisKort & "', '" & prisKontant & "', '" & prisKredit & "', 'Mad', 'Online', '" & Kundenr & " ', '" & current_order_data(1).Replace("'", "") & "', '" & Telefonnr & "')"
                            diamond_cmd.ExecuteNonQuery()

                        End If
                    Next

                    ' Luk forbindelse til Diamond Basic
                    diamond_conn.Close()

                    add_log("CLIENT", "Ordre tilføjet til Diamond Basic " & current_order_data(1))

                Catch ex As Exception

                    ' Fejl under overførsel af ordre til Diamond Basic
                    add_log("CLIENT", "Kunne ikke overføre ordre til Diamond Basic " & current_order_data(1) & " (" & ex.Message & ")")
                    add_log("EXCEPTION", ex.Message)

                End Try

            End If

        Else

            ' Ordre kunne ikke bekræftes
            state_text = "Kunne ikke bekræfte bestillingsnr. " & current_order_data(1) & "..."
            add_log("CLIENT", "Kunne ikke bekræfte bestillingsnr. " & current_order_data(1) & " (" & response(0) & ")")

        End If

        ' Udskriv ordre, som er blevet accepteret
        If last_confirm_order <> current_order_data(1) Then

            If cbPrintPort.Text = "bonprint" Or cbPrintPort.Text.StartsWith("COM") Then

                ' Vi skal til bonprint på COM eller BTH port
                Dim bonprint_error As Boolean = False

                Try

                    ' Opret web client og dan Bon
                    Dim myClient As New System.Net.WebClient

                    ' Kald af webserver og hent bon
                    Dim myByteArray As Byte() = myClient.DownloadData("http://portal.example/?module=Veldatec_dk&page=order2bon_2&id=" & current_order_data(1) & "&timestamp=" & current_order_data(2))

                    ' Lav fil om til string
                    Dim myByteString As String = ""
                    For myBytePointer As Long = 0 To myByteArray.Length - 1
                        myByteString += Chr(myByteArray(myBytePointer))
                    Next
                    Dim pos As New SolrizaPosPrint

                    ' Hvis bonprint, eller EPSON thermoprinter, så skal vi bruge pos driver - ellers skal det være printer på COM eller BTH port, så skal vi bruge normal print
                    If cbPrintPort.Text = "bonprint" Then

                        ' Print bon
                        add_log("CLIENT", "Forsøger bonprint på '" & pos.FindPosPrinter & "'")
                        Dim posError As Integer = pos.PrintText(myByteString)
                        If posError <> 0 Then
                            add_log("EXCEPTION", "Fejl ved udskrift af bon - " & posError)
                        Else
                            ' Udskrift OK, så nu skal vi evt. printe en kopi
                            If Me.cbUdskrivKopi.Checked And Not current_order_data(1).StartsWith("MESSAGE_") Then
                                pos.PrintText(myByteString)
                            End If
                        End If

                    Else

                        ' Åben Serial Port
                        If Not SerialPort1.IsOpen Then
                            SerialPort1.BaudRate = 19200
                            SerialPort1.PortName = cbPrintPort.Text
                            SerialPort1.Open()
                        End If

                        ' Print bon
                        SerialPort1.Write(pos.ParsePosData(myByteString))

                        ' Skal der printes en kopi?
                        If Me.cbUdskrivKopi.Checked And Not current_order_data(1).StartsWith("MESSAGE_") Then
                            SerialPort1.Write(pos.ParsePosData(myByteString))
                        End If

                    End If

                Catch ex As Exception
                    add_log("EXCEPTION", ex.Message)
                    bonprint_error = True
                End Try

                ' Udskrift af bon fejler - printer normal
                If bonprint_error Then
                    add_log("EXCEPTION", "Fejl ved udskrift af bon - printer på normal vis")

                    ' Udskriv bon
                    Me.wbOrder.Print()

                    ' Skal der printes en kopi?
                    If Me.cbUdskrivKopi.Checked And Not current_order_data(1).StartsWith("MESSAGE_") Then
                        Me.wbOrder.Print()
                    End If

                End If

            Else

                ' Normal printer, så print bestillingen
                Me.wbOrder.Print()

                ' Skal der printes en kopi?
                If Me.cbUdskrivKopi.Checked And Not current_order_data(1).StartsWith("MESSAGE_") Then
                    Me.wbOrder.Print()
                End If

            End If

            ' Gem last print ordre
            last_confirm_order = current_order_data(1)

        End If

        ' Slet current_order_data og navigate tilbage til order_state
        current_order_data = {}
        Me.wbOrder.Navigate("http://portal.example/?module=Veldatec_dk&page=order_state&username=" & Uri.EscapeDataString(Me.tbUsername.Text) & "&password=" & Uri.EscapeDataString(Me.tbPassword.Text) & "&version=" & program_version)

        ' Hvis der var et panel før, så tilbage til det
        If Me.CurrentPanel <> "" Then
            ShowPanel(CurrentPanel)
        End If

    End Sub

    Private Sub btReject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReject.Click

        ' Lås knapper
        Me.btConfirm.Enabled = False
        Me.btReject.Enabled = False

        ' Er ordren blevet afvist før?
        If last_reject_order <> current_order_data(1) Then

            ' Skal vi fokusere på afvis skærmbilledet?
            Dim reject_reason As String = ""
            If current_order_data(1).StartsWith("MESSAGE_") Then

                ' Afvis besked direkte
                reject_reason = "-"

            Else

                ' Spørg efter afvisningsgrund
                Dim myReject As New RejectReason
                myReject.ShowDialog()
                reject_reason = myReject.tbRejectReason.Text
                myReject.Dispose()

            End If

            ' Skal vi stadig afvise?
            If reject_reason <> "" Then

                ' Klik, så lad os afvise
                Dim response As Array = server_request("REJECT_ORDER", current_order_data(1), reject_reason)
                add_log("CLIENT", "REJECT_ORDER|" & current_order_data(1) & "|" & reject_reason)
                If response(0) = "REJECT_OK" Then
                    state_text = "Bestillingsnr. " & current_order_data(1) & " afvist..."
                    add_log("SERVER", "REJECT_OK")
                    state = "OK"
                Else
                    state_text = "Kunne ikke afvise bestillingsnr. " & current_order_data(1) & "..."
                    add_log("CLIENT", "Kunne ikke afvise bestillingsnr. " & current_order_data(1) & " (" & response(0) & ")")
                End If

                ' Gem last_reject_order
                Me.last_reject_order = current_order_data(1)
                Me.last_reject_reason = reject_reason

                ' Nulstil current_order_data og navigate tilbage til order_state
                current_order_data = {}
                Me.wbOrder.Navigate("http://portal.example/?module=Veldatec_dk&page=order_state&username=" & Uri.EscapeDataString(Me.tbUsername.Text) & "&password=" & Uri.EscapeDataString(Me.tbPassword.Text) & "&version=" & program_version)

                ' Hvis der var et panel før, så tilbage til det
                If Me.CurrentPanel <> "" Then
                    ShowPanel(CurrentPanel)
                End If

            Else

                ' Nej - vi vil ikke afvise alligevel, så enable knapperne
                btConfirm.Enabled = True
                btReject.Enabled = True

            End If

        Else

            ' Der blev lige afvist en ordre med samme nummer - så send den sidste reject reason
            Dim response As Array = server_request("REJECT_ORDER", current_order_data(1), last_reject_reason)
            add_log("CLIENT", "REJECT_ORDER|" & current_order_data(1) & "|" & last_reject_reason)
            If response(0) = "REJECT_OK" Then
                state_text = "Bestillingsnr. " & current_order_data(1) & " afvist..."
                add_log("SERVER", "REJECT_OK")
                state = "OK"
            Else
                state_text = "Kunne ikke afvise bestillingsnr. " & current_order_data(1) & "..."
                add_log("CLIENT", "Kunne ikke afvise bestillingsnr. " & current_order_data(1) & " (" & response(0) & ")")
            End If

            ' Nulstil current_order_data
            current_order_data = {}

            ' Hvis der var et panel før, så tilbage til det
            If Me.CurrentPanel <> "" Then
                ShowPanel(CurrentPanel)
            End If

        End If

    End Sub

    Private Sub tbUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUsername.TextChanged
        Me.timerSaveSettings.Enabled = False
        Me.timerSaveSettings.Enabled = True
    End Sub

    Private Sub tbPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPassword.TextChanged
        Me.timerSaveSettings.Enabled = False
        Me.timerSaveSettings.Enabled = True
    End Sub

    Private Sub cbAutoConfirm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoConfirm.CheckedChanged
        Me.timerSaveSettings.Enabled = False
        Me.timerSaveSettings.Enabled = True
    End Sub

    Private Sub timerSaveSettings_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerSaveSettings.Tick
        Me.timerSaveSettings.Enabled = False
        save_settings()
    End Sub

    Private Sub cbUdskrivKopi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUdskrivKopi.CheckedChanged
        Me.timerSaveSettings.Enabled = False
        Me.timerSaveSettings.Enabled = True
    End Sub

    Private Function checkSerialPort() As Boolean

        ' Er der forbindelse til serial porten?
        If timeoutSerialPort > 0 Then

            ' Tæl timeout ned
            timeoutSerialPort -= 1

            ' Ingen forbindelse, da timeout er aktiv
            Return (False)

        Else

            ' Tjek om serialport på plads
            Try

                If cbPrintPort.Text.StartsWith("COM") Then

                    ' Serial port skal være åbnet, og hvis den er åben, skal den være den rigtige
                    If SerialPort1.IsOpen And SerialPort1.PortName <> cbPrintPort.Text Then
                        SerialPort1.Close()
                    End If

                    ' Hvis Serial port ikke er åbnet, så åben den
                    If Not SerialPort1.IsOpen Then
                        SerialPort1.BaudRate = 19200
                        SerialPort1.PortName = cbPrintPort.Text
                        SerialPort1.Open()
                    End If

                Else

                    ' Serial port må ikke være åbnet
                    If SerialPort1.IsOpen Then
                        SerialPort1.Close()
                    End If

                End If

                Return SerialPort1.IsOpen

            Catch ex As Exception
                add_log("EXCEPTION", ex.Message)
                timeoutSerialPort = 60
                Return (False)
            End Try

        End If
    End Function

    Private Sub timerServer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timerServer.Elapsed

        ' Run only if settings are loaded
        If settings_is_loaded Then


            ' TOPMENU - Hvis meny data er blevet hentet fra internettet, så lav menu om
            If menuData <> "" Then

                ' Nulstil meny, hvis den er synlig
                For i = 0 To msTop.Items.Count - 1
                    Try
                        If msTop.Items(i).Tag.ToString.StartsWith("dynamic|") Then
                            msTop.Items(i).Visible = False
                        End If
                    Catch ex As Exception

                    End Try
                Next

                ' Split menu op i en array og rediger nu
                Dim menuLines() As String = menuData.Split(vbCr)

                ' Loop igennem menu
                Dim parentItem As New ToolStripMenuItem
                For i = 0 To menuLines.Length - 1
                    Dim menuRow() As String = menuLines(i).Split("|")

                    If menuRow.Length = 2 Then

                        ' Top menu
                        parentItem = CType(msTop.Items.Add(menuRow(1)), ToolStripMenuItem)
                        parentItem.Tag = "dynamic|"

                    ElseIf menuRow.Length = 3 Then

                        ' Item
                        Dim newItem
                        If CDbl(menuRow(0)) = 0 Then
                            newItem = msTop.Items.Add(menuRow(1), Nothing, AddressOf Me.msTop_Click)
                        Else
                            newItem = parentItem.DropDownItems.Add(menuRow(1), Nothing, AddressOf Me.msTop_Click)
                        End If
                        newItem.Tag = "dynamic|" & menuRow(2)

                    End If
                Next

                ' Fjern menudata
                menuData = ""

            End If

            ' Tjek om seriel port virker
            checkSerialPort()

            ' Tæl timeout op
            timeoutServer += 1

            ' Tjek om veldatec thread kører
            Try
                ' Er veldatec alive, men den svare stadig ikke, så skal vi alligevel gå videre :)
                If thread_veldatec.IsAlive AndAlso timeoutServer > 60 Then
                    add_log("CLIENT", "Thread afsluttes da den ikke svarer...")
                    thread_veldatec.Abort()
                End If

                ' Er veldatec dead, eller den har haft timeout siden sidste forbindelse
                If timeoutServer > 60 Or thread_veldatec.IsAlive() = False Then
                    add_log("CLIENT", "Starter thread")
                    state = "DISCONNECTED"
                    thread_veldatec = New Threading.Thread(AddressOf Me.sub_thread_veldatec)
                    thread_veldatec.IsBackground = True
                    thread_veldatec.Start()
                    timeoutServer = 0
                End If

            Catch ex As Exception
                add_log("EXCEPTION", ex.Message)
            End Try

            ' Hvis der ikke er en ordre alligevel, så ingen ordre aktiv!
            If state = "WORKING" And current_order_data.Length = 0 Then
                state = "CONNECTED"
            End If

            ' Skal Ordrevindue genstartes?
            If restart_the_app Then

                ' Timer slukkes
                timerServer.Enabled = False

                ' Ordrevindue genstartes
                Application.Restart()

            End If

        End If

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        show_main_form("order")
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        show_main_form("settings")
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ManuelClose()
    End Sub

    Private Sub end_program()

        ' Luk thread, der giver kontakt til serveren
        Try
            If thread_veldatec.IsAlive Then
                thread_veldatec.Abort()
            End If
        Catch ex As Exception
            add_log("EXCEPTION", ex.Message)
        End Try

        ' Luk thread, der tjekker updates
        Try
            If thread_updates.IsAlive Then
                thread_updates.Abort()
            End If
        Catch ex As Exception
            add_log("EXCEPTION", ex.Message)
        End Try

        ' Luk systray
        Try
            taskbar.Visible = False
            taskbar.Dispose()
        Catch ex As Exception
            add_log("EXCEPTION", ex.Message)
        End Try

        ' Luk serial port
        Try
            If SerialPort1.IsOpen Then
                SerialPort1.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ' TABS functionality
    Private Sub show_main_form(ByVal tab As String)

        ' Vis hovedvindue og gå til tab
        If Me.InvokeRequired Then

            ' Vis hovedvindue - Invoke da sub er kaldt fra en anden thread
            Me.Invoke(New show_main_form_delegate(AddressOf show_main_form), New Object() {tab})

        Else

            ' Vis hovedvindue fra main thread
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            Me.BringToFront()
            Me.Focus()

            ' TABS
            ShowPanel(tab)

        End If

    End Sub

    Private Delegate Sub show_main_form_delegate(ByVal tab As String)

    Private Sub taskbar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles taskbar.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' Venstre klik på taskbar icon

            ' Vis hovedvindue
            show_main_form("order")

        End If
    End Sub

    Private Sub timerStatusBarUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerStatusBarUpdate.Tick
        Me.sbState.Text = state_text
    End Sub

    Private Sub Form1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

        ' Hvis bruger minimerer Ordrevindue, så skal det formentlig skjules
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If

    End Sub

    Private Sub wbOrder_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbOrder.DocumentCompleted

        ' Web page loadet, så fortsæt med webOrder load
        webOrderLoaded()

    End Sub

    Private Sub cbDiamond_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDiamond.CheckedChanged

        ' Gem settings
        Me.timerSaveSettings.Enabled = False
        Me.timerSaveSettings.Enabled = True

    End Sub

    Private Sub msTop_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Hent URL
        Me.wbWeb.DocumentText = "<html><body style=""background-color: #f0f0f0;""></body></html>"
        Application.DoEvents()
        Dim do_ As String = ""
        Try
            do_ = sender.tag
            If do_.StartsWith("dynamic|") Then
                do_ = do_.Substring(8)
            Else
                do_ = ""
            End If
        Catch ex As Exception

        End Try

        ' Navigere web obrowser
        Me.wbWeb.Navigate("http://portal.example/?module=Veldatec_dk&page=pizzeria2&do=" & do_ & "&username=" & Uri.EscapeDataString(tbUsername.Text) & "&password=" & Uri.EscapeDataString(tbPassword.Text) & "&version=" & program_version)

        ' Gå til internet browser
        ShowPanel("web")

    End Sub

    Private Sub UpdateAutoStart()

        Try

            ' Fjern key og dan den igen
            Dim regkey As RegistryKey
            regkey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            regkey.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)

            If Me.cbAutoStart.Checked Then
                Dim execLocation As String = ""

                If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then

                    execLocation = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
                    If IO.Directory.Exists(execLocation & "\Programmer") Then
                        execLocation = execLocation & "\Programmer"
                    Else
                        execLocation = execLocation & "\Programs"
                    End If
                    execLocation = execLocation & "\" & Application.CompanyName & "\" & Application.ProductName & ".appref-ms"
                Else
                    execLocation = Application.ExecutablePath
                End If

                regkey.SetValue("Ordrevindue", execLocation)
            Else
                regkey.DeleteValue("Ordrevindue")
            End If
            regkey.Close()

        Catch ex As Exception
            add_log("EXCEPTION", ex.Message)
        End Try

    End Sub

    Private Sub Thread_Check_For_Updates()
        ' Tjek for updates i separat thread

        ' Menu
        Try
            Dim page As New System.Net.WebClient
            menuData = page.DownloadString("http://orders.example/menu.php")
            SaveSetting("Veldatec", "Settings", "Menu", menuData)
        Catch ex As Exception

        End Try

        ' Ordrevindue
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then

            ' Get current deployment
            Dim ad As ApplicationDeployment

            ' Get detailed update information
            Dim info As UpdateCheckInfo = Nothing
            ad = ApplicationDeployment.CurrentDeployment
            Try
                info = ad.CheckForDetailedUpdate()
            Catch dde As DeploymentDownloadException
                add_log("EXCEPTION", dde.Message)
                Exit Sub
            Catch ioe As InvalidOperationException
                add_log("EXCEPTION", ioe.Message)
                Exit Sub
            End Try

            ' Check whether an update is available; install if so
            If info.UpdateAvailable Then
                Try
                    ad.Update()
                Catch dde As DeploymentDownloadException
                    add_log("EXCEPTION", dde.Message)
                End Try
            End If
        End If

    End Sub

    Private Sub TimerOrder_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerOrder.Tick

        ' Afspil lyd
        If cbSound.Checked Then
            System.Media.SystemSounds.Asterisk.Play()
        End If

        TimerOrderCount += 1
        If TimerOrderCount > 5 Then
            TimerOrder.Enabled = False
        End If

    End Sub

    Private Sub cbSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSound.CheckedChanged
        save_settings()
    End Sub

    Private Sub cbPrintPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrintPort.SelectedIndexChanged
        timeoutSerialPort = 0
        If cbPrintPort.Text = "standard" Then
            buttonTestPrint.Enabled = False
        Else
            buttonTestPrint.Enabled = True
        End If
        save_settings()
    End Sub

    Private Sub buttonTestPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonTestPrint.Click

        Dim Test As String = "control|double_height" & vbCrLf & _
                   "control|align_center" & vbCrLf & _
                   "control|double_width" & vbCrLf & _
                   "TEST PRINT" & vbCrLf & _
                   "control|align_left" & vbCrLf & _
                   "control|double_height_off" & vbCrLf & _
                   "control|double_width_off" & vbCrLf & _
                   "ABCDEFGHIJKLMNOPQRSTUVWXYZÆØÅ"

        Dim pos As New SolrizaPosPrint

        If Not pos.PrintPosData(Test) Then
            MsgBox("Print fejltet - se venligst mere under 'Log'")
        End If


    End Sub

    Private Sub IndstillingerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IndstillingerToolStripMenuItem.Click
        ShowPanel("settings")
    End Sub

    Private Sub LogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogToolStripMenuItem.Click
        ShowPanel("log")
    End Sub

    Private Sub AfslutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfslutToolStripMenuItem.Click
        ManuelClose()
    End Sub

    Private Sub StartToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartToolStripMenuItem.Click
        ShowPanel("order")
    End Sub

    Private Sub cbAutoStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoStart.CheckedChanged
        save_settings()
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar1.PanelClick

    End Sub

End Class
