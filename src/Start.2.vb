' Runs the main workstation window: startup, shutdown, connection setup and the menus that open
' child windows. Start_Load sets the thread culture and builds the NIML message bridge. It
' registers two UMSRoute objects with the bridge, starts the spread monitor and reads settings and
' menus. It then makes sure Data.SELDAREX exists, opens Cn and tries the port allocation socket
' through OpenPMBConnection. ConnectTCP later opens the TCP and UDP feeds, and only after both
' succeed does it enable the three fetch timers and start the bridge; ExitToolStripMenuItem_Click
' stops them again. When the user is LOGGED_ON, Start_FormClosing and ExitToolStripMenuItem_Click
' call each other, so a close passes through the exit dialog and frmLogOff first.
Imports System.Data.OleDb
Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start_Load gives this route the 1600-range message type numbers and adds it to
    ''' NIML_MsgBridge.UMSRouteRegister; WithEvents lets this class handle its events.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Same type as UMSRouteObj, but Start_Load gives it the 1700-range numbers and adds it to
    ''' BCastRouteRegister instead.
    ''' </summary>
    Public WithEvents BCastRouteObj As New UMSRoute
    ''' <summary>
    ''' Each queue gets its own constructor argument: 20000 for the two main queues and 5000 for
    ''' PostUMSFetchArr1.
    ''' </summary>
    Public PostUMSFetchArr As New CirQueue(20000)
    Public PostUMSFetchArr1 As New CirQueue(5000)
    Public PostBCastFetchArr As New CirQueue(20000)

    ''' <summary>
    ''' WithEvents, so this class can handle the document's print events.
    ''' </summary>
    Private WithEvents Pdoc As New System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Arms the Ctrl+Alt+Shift+M sequence in Start_KeyDown. The first press sets it and the second
    ''' clears it and opens Untitled, so the dialog needs two presses in a row.
    ''' </summary>
    Private GSFlag As Boolean = False
    Dim LastSessionStr As String = ""

    ''' <summary>
    ''' Shared fields hold one value for the whole application, not one per Start instance.
    ''' </summary>
    Public Shared ALOTimer As Integer = 15
    Public Shared ALOFlag As Boolean = False
    Public Shared ALOFlag_XML As Boolean = False
    Public Shared Var1 As Integer = 0
    Public Shared Var2 As Integer = 0
    Public Shared Var3 As Integer = 0
    Public Shared Var4 As Integer = 0

    ''' <summary>
    ''' Opening of an RTF document: one Swiss-family font, a colour table whose entries 1 to 3 are
    ''' red, green and blue, and a right-aligned paragraph at 18 half-points.
    ''' </summary>
    Dim RtfMain As String = "{\rtf1\ansi" & _
    "\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fcharset0 Arial;}}" & _
    "{\colortbl ;\red255\green0\blue0;\red0\green128\blue0;\red0\green0\blue255;}" & _
    "{\*\generator Msftedit 5.41.15.1515;}\viewkind4\uc1\pard\qr\f0\fs18 "

    Dim RtfDetail As String = ""
    Dim RtfDetail_DI As String = ""

    ''' <summary>
    ''' Sets the colour back to the default entry 0, ends the paragraph and closes the group that
    ''' RtfMain opened.
    ''' </summary>
    Dim RtfFooter As String = "\cf0\par}"

    ''' <summary>
    ''' Builds only the designer controls; all other setup waits for Start_Load.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' While LOGGED_ON, the close is always cancelled and the exit dialog decides what happens.
    ''' Button 1 runs the sign-off, button 2 exits without it, and any other choice leaves the form
    ''' open. When the user is not LOGGED_ON, the NIML is closed and Cn is closed if it is open.
    ''' </summary>
    Private Sub Start_FormClosing(ByVal sender As Object, ByVal e As _
               System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Application is closing
        If LogOnStatus = eLogOnStatus.LOGGED_ON Then
            ' Cancel closing & start LOGGED_OFF procedure
            e.Cancel = True
            Dim MybMsgBox_ExitDlg As New MyMsgBox_ExitDlg
            MybMsgBox_ExitDlg.StartPosition = FormStartPosition.CenterScreen
            ' ShowDialog blocks until the user picks a button, so SelButton is read only after the
            ' choice is made.
            MybMsgBox_ExitDlg.ShowDialog()

            MybMsgBox_ExitDlg.WindowState = FormWindowState.Normal
            If MybMsgBox_ExitDlg.SelButton = 1 Then
                frmLogOff.ExitFlag = True
                frmLogOff.StartPosition = FormStartPosition.CenterScreen
                ' If the sign-off leaves the user no longer LOGGED_ON, ExitToolStripMenuItem_Click
                ' stops the timers and bridge and closes the form again. That second FormClosing
                ' finds the user not LOGGED_ON and takes the Else branch.
                frmLogOff.ShowDialog()
                ' Check if the user clicked the Close button and 
                ' pressed Y to exit 
                If LogOnStatus <> eLogOnStatus.LOGGED_ON Then
                    ' Signoff completed successfully 
                    ExitToolStripMenuItem_Click(sender, e)
                End If
            ElseIf MybMsgBox_ExitDlg.SelButton = 2 Then
                '  Don't close signoff directly close application
                LogOnStatus = eLogOnStatus.LOGGED_OUT
                ' Application.Exit raises FormClosing again. Because LogOnStatus was set to
                ' LOGGED_OUT first, that pass takes the signed-off branch instead of showing the
                ' dialog again.
                Application.Exit()
            End If
        Else
            ' Current user is signed off 
            Utility.CloseNIML()
            ' Load can close the form before Cn.Open runs (Template.SELDAREX missing), so the state is
            ' checked rather than assumed.
            If Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' And is used instead of AndAlso, so every operand is evaluated; with these Boolean operands
    ''' the result is the same.
    ''' </summary>
    Private Sub Start_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.Control And e.Alt And e.Shift And e.KeyCode = Keys.M Then
            If GSFlag Then
                GSFlag = False
                Untitled.StartPosition = FormStartPosition.CenterScreen
                ' Modal; GSFlag is already cleared, so the next press starts the two-press
                ' sequence over.
                Untitled.ShowDialog()
            Else
                GSFlag = True
            End If
        End If

        If e.Control And e.Alt And e.KeyCode = Keys.I Then
            '  Show debugging object
            Form1.Show()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: settings are read before the menus and forms that depend on them, and
    ''' the template check comes before the store is copied and opened. A missing template closes
    ''' the form, and nothing after that runs, including the connection attempt.
    ''' </summary>
    Private Sub Start_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' en-GB is changed to drop the currency symbol and to group digits as {3, 2}. The first
        ' group left of the decimal point has three digits and every further group has two, so
        ' 12345678 formatted with N0 gives 1,23,45,678.
        Dim CultureUK As New System.Globalization.CultureInfo("en-GB")
        Dim SqlStr As String
        Dim Cmd As OleDbCommand
        Dim Adapter As OleDbDataAdapter
        Dim dtblx As New DataTable

        ' Starts False; the first hover over TableLayoutPanel1 sets it True.
        tabresized = False

        CultureUK.NumberFormat.CurrencySymbol = ""
        CultureUK.NumberFormat.CurrencyGroupSeparator = ","
        CultureUK.NumberFormat.CurrencyGroupSizes = New Integer() {3, 2}
        CultureUK.NumberFormat.NumberGroupSeparator = ","
        CultureUK.NumberFormat.NumberGroupSizes = New Integer() {3, 2}
        ' Only the thread running Start_Load gets this culture; other threads keep their own.
        Threading.Thread.CurrentThread.CurrentCulture = CultureUK

        ' Upper bound 1, so the buffer holds two bytes.
        SocketRcvArr = New Byte(1) {}

        ConnStatus = eConnStatus.NO_STATUS

        ' NOT_LOGGED_ON differs from LOGGED_ON, so a close at this point skips the exit dialog in
        ' Start_FormClosing.
        LogOnStatus = eLogOnStatus.NOT_LOGGED_ON
        ' ###########################################
        '  Set default values for various pre-logon 
        ' parameters
        ' -------------------------------------------
        TraderStatus = "N"
        ' Pre-logon defaults: a zero time offset and a zero clock string.
        TCorrection = "+00:00"
        ServerTime = "00:00:00"
        ' ############################################

        ' ############################################
        '  Set default values for starting windows of
        '  the application
        Text = "Trader Workstation ver. " & _
                VersionId & BetaStr

        SpotUpdtFlag = False
        SpotUpdtCount = 0

        ' #############################################
        '  Load environment variables
        ' ---------------------------------------------
        PathStr = My.Application.Info.DirectoryPath

        '  ##########################################################
        '  Step 1: Crete the communication bridge between NIML and UI
        ' =============================================================
        NIML_MsgBridge = New MsgBridge

        ' The route is filled before it goes into UMSRouteRegister, so the register never holds it
        ' with an empty type list.
        UMSRouteObj.RegisterUMSType(1601)
        UMSRouteObj.RegisterUMSType(1602)
        UMSRouteObj.RegisterUMSType(1603)
        UMSRouteObj.RegisterUMSType(1604)
        UMSRouteObj.RegisterUMSType(1606)
        UMSRouteObj.RegisterUMSType(1607)
        UMSRouteObj.RegisterUMSType(1608)
        UMSRouteObj.RegisterUMSType(1610)
        UMSRouteObj.RegisterUMSType(1615)
        UMSRouteObj.RegisterUMSType(1616)
        UMSRouteObj.RegisterUMSType(1618)
        UMSRouteObj.RegisterUMSType(1619)
        UMSRouteObj.RegisterUMSType(1630)
        UMSRouteObj.RegisterUMSType(1631)
        UMSRouteObj.RegisterUMSType(1633)
        UMSRouteObj.RegisterUMSType(1640)
        UMSRouteObj.RegisterUMSType(1641)
        UMSRouteObj.RegisterUMSType(1642)


        ' Add this object to the container of all such objects
        NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)


        ' ############ Broadcast Undestination routing #############
        ' ##########################################################
        BCastRouteObj.RegisterUMSType(1703)
        ' Broadcast types are in the 1700 range and go to BCastRouteObj, kept apart from the
        ' 1600-range types on UMSRouteObj.
        BCastRouteObj.RegisterUMSType(1704)
        BCastRouteObj.RegisterUMSType(1705)
        BCastRouteObj.RegisterUMSType(1707)
        BCastRouteObj.RegisterUMSType(1708)
        BCastRouteObj.RegisterUMSType(1709)
        BCastRouteObj.RegisterUMSType(1714)
        BCastRouteObj.RegisterUMSType(1716)
        BCastRouteObj.RegisterUMSType(1718)
        BCastRouteObj.RegisterUMSType(1720)
        BCastRouteObj.RegisterUMSType(1721)
        BCastRouteObj.RegisterUMSType(1722)
        BCastRouteObj.RegisterUMSType(1723)

        ' Add this object to the container of all such objects
        NIML_MsgBridge.BCastRouteRegister.Add(BCastRouteObj)

        ' The spread monitor places the legs of the pending spread orders the market reaches; Exit
        ' stops it.
        SpreadMon = New compSpreadMon
        ' Started during load, before any logon or connection. ExitToolStripMenuItem_Click stops
        ' it when SpreadMon is not Nothing.
        SpreadMon.StartSpreadMon()

        ' Set before the settings file and the alert main file are read, so the readers below may
        ' replace this default.
        OrdSubmitKey = eOrdSubmitKey.ENTER_ENTER

        '  Load menu items in the form menus
        Utility.AddMenuItem()

        '  Load default settings from the default settings file.
        '  This must be called before loading forms as user settings loaded
        '  during form load process is dependent upon settings loaded by this
        '  function call.
        Utility.ReadDefTagSetXMLFile()

        ' If OrdSubmitKey is read from Default Alert main file then it
        ' has been write to Defsetting xml file at the time of Logoff
        Utility.ReadOrdKeyFromAlertMainFile()

        '  Load contracts in the form menus
        Utility.AddMenuItemDC()

        '  Remove options from all menus
        SetMenuOption(False)

        ' Data.SELDAREX is created from this template, so without it the store cannot be opened. Exit
        ' Sub keeps Cn.Open from running on a form that is closing.
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Template.SELDAREX") = False Then
            ' Modal, so the form closes only after the user acknowledges the message.
            MsgBox("Software cannot find Template.SELDAREX in application path. " & _
                   vbCrLf & _
                   "Please, contact software vendor.", MsgBoxStyle.Critical)
            ' Closing from Load runs Start_FormClosing while the user is NOT_LOGGED_ON. That takes
            ' the signed-off branch, which is why it checks Cn.State instead of closing Cn
            ' blindly.
            Me.Close()
            Exit Sub
        End If

        ' The template is copied only when Data.SELDAREX is absent, so an existing store is never
        ' overwritten. FirstFlag marks a freshly created one.
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Data.SELDAREX") = False Then
            ' CopyFile without overwrite is only reached when the target is absent, so it cannot
            ' fail because the file already exists.
            My.Computer.FileSystem.CopyFile(My.Application.Info.DirectoryPath & "\Template.SELDAREX", My.Application.Info.DirectoryPath & "\Data.SELDAREX")
            FirstFlag = True
        End If

        ' ConnStr carries a {0} placeholder that receives the full path of Data.SELDAREX.
        Cn.ConnectionString = String.Format(ConnStr, My.Application.Info.DirectoryPath & "\Data.SELDAREX")
        ' Opened before OpenPMBConnection, so the store is available even if the user chooses to
        ' work offline.
        Cn.Open()

        ' PortAllocationFlag defaults to False, so the allocation connection is tried on each load
        ' unless something set the flag first.
        If PortAllocationFlag = False Then
            If OpenPMBConnection() = False Then
                If MsgBox("Connection to CTS Failed...." & vbCrLf & _
                          "Continue working offline ?", _
                          MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = vbNo Then
                    ' No closes the form through Start_FormClosing; Yes leaves it open with no
                    ' allocation connection.
                    Me.Close()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Each connection attempt replaces this with a new compTCP. Because it is WithEvents, handlers
    ''' move to the new instance and the previous one is no longer handled.
    ''' </summary>
    Private WithEvents TempTCP As New compTCP
    Public PortAllocationFlag As Boolean = False
    ''' <summary>
    ''' Tries the allocation server in two stages. First it uses the address resolved from the
    ''' configured URL for the current ServerType; if that resolves to nothing or fails, it uses an
    ''' address typed into frmCTSConnIP, prefilled with the stored IP. On success with a different
    ''' address, the new IP is kept in memory and written to the HOST1 default setting.
    ''' </summary>
    Public Function OpenPMBConnection() As Boolean
        Dim ReturnFlag As Boolean = False
        Dim Str As String
        Dim Port As Integer
        Dim IpAddress As String

        If ServerType = eCurrEvnt.PRODUCTION_SERVER Then
            ' Port is chosen here together with the URL and is reused by the manual retry below,
            ' so only the address can be corrected.
            IpAddress = Utility.GetIPAddress(IXTAVEL_Central_Trading_Server_URL)

            Port = Port_Allocator_Port_No
        Else
            IpAddress = Utility.GetIPAddress(TNMCE_Central_Trading_Server_URL)
            Port = TPort_Allocator_Port_No
        End If

        ' An empty result skips this stage; ReturnFlag stays False and the manual prompt follows.
        If IpAddress <> String.Empty Then

            ' Trimmed through Utility.GetTrimmedStrWO32 before use, just like the address typed
            ' into the prompt.
            IpAddress = Utility.GetTrimmedStrWO32(IpAddress)
            TempTCP = New compTCP

            ' The fresh instance's SocketName is compared with NoName: if equal it becomes
            ' "Connection Allocation", otherwise NoName.
            TempTCP.SocketName = If(TempTCP.SocketName.Equals(eSocketType.NoName.ToString), "Connection Allocation", eSocketType.NoName.ToString)
            Str = IpAddress

            If TempTCP.Connect(Str, Port) = True Then
                ReturnFlag = True
                ' Receiving starts only after Connect returns True.
                TempTCP.StartReceive()

            Else
                ReturnFlag = False
            End If
        End If

        If ReturnFlag = False Then
            ' IIf evaluates both branches and returns Object; both branches are plain fields, so
            ' only the selected value matters.
            frmCTSConnIP.CTSIPAddress = IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, IXTAVEL_Central_Trading_Server_IP, TNMCE_Central_Trading_Server_IP)
            ' Modal: the method waits until the prompt closes, then reads whatever address the
            ' user left in CTSIPAddress.
            frmCTSConnIP.ShowDialog()
            IpAddress = Utility.GetTrimmedStrWO32(frmCTSConnIP.CTSIPAddress)
            TempTCP = New compTCP

            TempTCP.SocketName = If(TempTCP.SocketName.Equals(eSocketType.NoName.ToString), "Connection Allocation", eSocketType.NoName.ToString)
            Str = IpAddress

            If TempTCP.Connect(Str, Port) = True Then
                ReturnFlag = True
                TempTCP.StartReceive()

            Else
                ReturnFlag = False
            End If
        End If

        ' Example: production stored IP differs from the address that just connected. The field is
        ' updated and HOST1's production value is rewritten, while the test value is left as read.
        If ReturnFlag Then
            If ServerType = eCurrEvnt.PRODUCTION_SERVER Then
                If IpAddress <> IXTAVEL_Central_Trading_Server_IP Then
                    IXTAVEL_Central_Trading_Server_IP = IpAddress
                    ' A new DefaultSettings is read, only its HOST1 entry is changed, and the
                    ' whole set is written back, so the other entries are saved as they were read.
                    Dim DefSettingCls As New Utility.DefaultSettings
                    DefSettingCls.ReadSettings()
                    For Each Sett As Utility.Def_Setting In DefSettingCls.DefDet
                        If Sett.ParameterTag = "HOST1" Then
                            Sett.DefVal_ProdServer = IpAddress
                        End If
                    Next
                    DefSettingCls.WriteSettings()
                End If
            Else
                ' Same persistence as the production branch, but against the test-server IP and
                ' the test value of HOST1.
                If IpAddress <> TNMCE_Central_Trading_Server_IP Then
                    TNMCE_Central_Trading_Server_IP = IpAddress
                    Dim DefSettingCls As New Utility.DefaultSettings
                    DefSettingCls.ReadSettings()
                    For Each Sett As Utility.Def_Setting In DefSettingCls.DefDet
                        If Sett.ParameterTag = "HOST1" Then
                            Sett.DefVal_TestServer = IpAddress
                        End If
                    Next
                    DefSettingCls.WriteSettings()
                End If
            End If
        End If

        Return ReturnFlag


    End Function
    ''' <summary>
    ''' Makes one attempt with the stored IP and the allocator port for ServerType: no URL lookup,
    ''' no prompt and nothing saved. ReturnFlag starts as the Boolean default, False.
    ''' </summary>
    Public Function OpenPMBConnection_old() As Boolean
        Dim ReturnFlag As Boolean
        Dim Str As String
        Dim Port As Integer
        Dim IpAddress As String

        TempTCP = New compTCP
        TempTCP.SocketName = If(TempTCP.SocketName.Equals(eSocketType.NoName.ToString), "Connection Allocation", eSocketType.NoName.ToString)

        If ServerType = eCurrEvnt.PRODUCTION_SERVER Then
            IpAddress = IXTAVEL_Central_Trading_Server_IP
            Port = Port_Allocator_Port_No
        Else
            IpAddress = TNMCE_Central_Trading_Server_IP
            Port = TPort_Allocator_Port_No
        End If
        Str = IpAddress

        If TempTCP.Connect(Str, Port) = True Then
            ReturnFlag = True
            TempTCP.StartReceive()
        Else
            ReturnFlag = False
        End If

        Return ReturnFlag

    End Function

    ''' <summary>
    ''' The only code shown that changes tabresized; it goes from False to True once and stays True.
    ''' </summary>
    Private Sub TableLayoutPanel1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel1.MouseHover
        If tabresized = False Then
            tabresized = True
        End If
    End Sub
    Private Sub ssStart_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ssStart.MouseEnter
    End Sub

    Private Sub ssStart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ssStart.MouseMove
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
    End Sub
    Private Sub panelInfoWindow_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelInfoWindow.MouseHover
    End Sub
    ''' <summary>
    ''' When the user is not LOGGED_ON, it disables the three fetch timers, stops the bridge and
    ''' spread monitor, then closes; that close runs FormClosing, which closes NIML and Cn. When
    ''' LOGGED_ON, it calls Start_FormClosing directly with a new event argument. e.Cancel is set
    ''' only on that object, so this click never closes the form itself on that path.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        If LogOnStatus <> eLogOnStatus.LOGGED_ON Then
            UMSFetchTimer.Enabled = False
            UMSFetchTimer1.Enabled = False
            BCastFetchTimer.Enabled = False

            NIML_MsgBridge.StopMsgBridge()
            If Not SpreadMon Is Nothing Then SpreadMon.StopSpreadMon()

            Me.Close()

        Else
            ' Current user is logged on raise form_closing event for 
            ' normal sign off procedure
            Call Start_FormClosing(sender, New _
                   System.Windows.Forms.FormClosingEventArgs(CloseReason.ApplicationExitCall, False))
        End If
    End Sub

    ''' <summary>
    ''' The checked state is flipped first, and Visible and Enabled both follow it, so the menu tick
    ''' and the panel stay in step.
    ''' </summary>
    Private Sub MarketTradesTickerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarketTradesTickerToolStripMenuItem.Click

        MarketTradesTickerToolStripMenuItem.Checked = Not MarketTradesTickerToolStripMenuItem.Checked
        panTicker_F.Visible = MarketTradesTickerToolStripMenuItem.Checked
        panTicker_F.Enabled = MarketTradesTickerToolStripMenuItem.Checked

    End Sub
    ''' <summary>
    ''' Same toggle as the market trades ticker, applied to panTicker_SE.
    ''' </summary>
    Private Sub SelfTickerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelfTickerToolStripMenuItem.Click

        SelfTickerToolStripMenuItem.Checked = Not SelfTickerToolStripMenuItem.Checked
        panTicker_SE.Visible = SelfTickerToolStripMenuItem.Checked
        panTicker_SE.Enabled = SelfTickerToolStripMenuItem.Checked

    End Sub
    ''' <summary>
    ''' Same toggle again, applied to panTicker_SP.
    ''' </summary>
    Private Sub SpotTickerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpotTickerToolStripMenuItem.Click

        SpotTickerToolStripMenuItem.Checked = Not SpotTickerToolStripMenuItem.Checked
        panTicker_SP.Visible = SpotTickerToolStripMenuItem.Checked
        panTicker_SP.Enabled = SpotTickerToolStripMenuItem.Checked

    End Sub
    Private Sub ToolStripSplitButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.Click

    End Sub
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click

    End Sub
    ''' <summary>
    ''' Menu item and toolbar button open the same modal frmLogon centred on screen.
    ''' </summary>
    Private Sub LogOnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogOnToolStripMenuItem.Click
        frmLogon.StartPosition = FormStartPosition.CenterScreen
        frmLogon.ShowDialog()
    End Sub
    Private Sub tsbLogon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLogon.Click
        frmLogon.StartPosition = FormStartPosition.CenterScreen
        frmLogon.ShowDialog()
    End Sub
    ''' <summary>
    ''' Menu item and toolbar button open the same modal frmLogOff; here ExitFlag is left as it is,
    ''' unlike in Start_FormClosing.
    ''' </summary>
    Private Sub LogOffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogOffToolStripMenuItem.Click
        frmLogOff.StartPosition = FormStartPosition.CenterScreen
        frmLogOff.ShowDialog()
    End Sub
    Private Sub tsbLogOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLogOff.Click

        frmLogOff.StartPosition = FormStartPosition.CenterScreen
        frmLogOff.ShowDialog()

    End Sub
    Private Sub ChangePasswordToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePasswordToolStripMenuItem.Click

        ' MenuFlag is set before ShowDialog so it is already in place when the dialog appears.
        frmChangePW.MenuFlag = True
        frmChangePW.StartPosition = FormStartPosition.CenterScreen
        frmChangePW.ShowDialog()

    End Sub
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click

    End Sub
    ''' <summary>
    ''' Connects the TCP link first, then the UDP multicast feeds, choosing production or test
    ''' addresses by ServerType. CONNECTED is set only when both succeed; it then enables the three
    ''' fetch timers and starts the bridge. Either failure sets FAILED. The result is True only on
    ''' full success.
    ''' </summary>
    Public Function ConnectTCP() As Boolean
        Dim i As Integer
        Dim ReturnFlag As Boolean = False
        Dim RespPacket() As Byte
        Dim ReqPacket() As Byte = New Byte(ReqPacketSize - 1) {}
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim ConnStatus_flag As Boolean = False

        ' CONNECTING is shown through UpdtConnStatus before the blocking attempts begin.
        ConnStatus = eConnStatus.CONNECTING
        UpdtConnStatus()
        If ServerType = eCurrEvnt.PRODUCTION_SERVER Then

            ' Example: if PortArr(0) fails and PortArr(1) connects, the loop exits with ReturnFlag
            ' True and PortArr(2) is never tried. If all three fail, ReturnFlag holds False from
            ' the last attempt.
            For i = 0 To 2
                ReturnFlag = NIML_MsgBridge.ConnectTCP(LAN_IP, PortArr(i))
                If ReturnFlag = True Then Exit For
            Next
            If ReturnFlag = True Then
                ReturnFlag = NIML_MsgBridge.ConnectUDP(IXTAVEL_Multicast_Group, _
                                                   Mkt_Pic_Mlt_Rec_IXTAVEL_Port, _
                                                    Spot_Tick_Mlt_Rec_IXTAVEL_Port, _
                                                      Fut_Tick_Mlt_Rec_IXTAVEL_Port)
                If ReturnFlag = True Then
                    ConnStatus_flag = True
                    ConnStatus = eConnStatus.CONNECTED
                    UpdtConnStatus()
                    ' The timers that drain the queues are enabled before StartMsgBridge, in the
                    ' same order on both server branches.
                    UMSFetchTimer.Enabled = True
                    UMSFetchTimer1.Enabled = True
                    BCastFetchTimer.Enabled = True
                    NIML_MsgBridge.StartMsgBridge()
                Else
                    ConnStatus = eConnStatus.FAILED
                    UpdtConnStatus()
                End If
            Else
                ConnStatus = eConnStatus.FAILED
                UpdtConnStatus()
            End If
        Else
            For i = 0 To 2
                ' Test-server path: TLAN_IP with the same three PortArr entries, followed by the
                ' T-prefixed multicast ports.
                ReturnFlag = NIML_MsgBridge.ConnectTCP(TLAN_IP, PortArr(i))
                If ReturnFlag = True Then Exit For
            Next

            If ReturnFlag = True Then
                ReturnFlag = NIML_MsgBridge.ConnectUDP(TNMCE_Multicast_Group, _
                                                               TMkt_Pic_Mlt_Rec_IXTAVEL_Port, _
                                                                    TSpot_Tick_Mlt_Rec_IXTAVEL_Port, _
                                                                       TFut_Tick_Mlt_Rec_IXTAVEL_Port)

                If ReturnFlag = True Then
                    ConnStatus_flag = True
                    ConnStatus = eConnStatus.CONNECTED
                    UpdtConnStatus()
                    UMSFetchTimer.Enabled = True
                    UMSFetchTimer1.Enabled = True
                    BCastFetchTimer.Enabled = True
                    NIML_MsgBridge.StartMsgBridge()
                Else
                    ConnStatus = eConnStatus.FAILED
                    UpdtConnStatus()
                End If
            Else
                ConnStatus = eConnStatus.FAILED
                UpdtConnStatus()
            End If
        End If
        ' Assigning to the function name sets the return value without leaving, so the cursor
        ' reset below still runs.
        ConnectTCP = ConnStatus_flag
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Function
    ''' <summary>
    ''' Dealer type 6 gets no order window from this item; any other type opens frmOrder with
    ''' FormType "B".
    ''' </summary>
    Private Sub PlaceBuyOrdersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceBuyOrdersToolStripMenuItem.Click

        If DealerType <> 6 Then
            ' Each window opened from these menu items follows the same steps. It becomes an MDI
            ' child of Start, PictureBox1 goes behind it, it is undocked and shown, then restored
            ' to Normal whether it was minimised or maximised before.
            frmOrder.MdiParent = Me
            frmOrder.FormType = "B"c

            PictureBox1.SendToBack()
            frmOrder.BringToFront()
            frmOrder.Dock = DockStyle.None
            frmOrder.StartPosition = FormStartPosition.CenterScreen
            frmOrder.Show()
            frmOrder.WindowState = FormWindowState.Normal

        End If
    End Sub
    Private Sub PlaceSellOrdersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceSellOrdersToolStripMenuItem.Click

        If DealerType <> 6 Then
            frmOrder.MdiParent = Me
            ' Same frmOrder instance as the buy item, so an already open window switches its
            ' FormType from "B" to "S".
            frmOrder.FormType = "S"c

            PictureBox1.SendToBack()
            frmOrder.BringToFront()
            frmOrder.Dock = DockStyle.None
            frmOrder.StartPosition = FormStartPosition.CenterScreen
            frmOrder.Show()
            frmOrder.WindowState = FormWindowState.Normal
        End If
    End Sub
    ''' <summary>
    ''' Batch entry window opened with the shared MDI child steps; no dealer-type check here.
    ''' </summary>
    Private Sub BatchEntryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchEntryToolStripMenuItem.Click

        frmBatchEntry.MdiParent = Me

        PictureBox1.SendToBack()
        frmBatchEntry.BringToFront()
        frmBatchEntry.Dock = DockStyle.None
        frmBatchEntry.StartPosition = FormStartPosition.CenterScreen
        frmBatchEntry.Show()
        frmBatchEntry.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Pending orders window opened with the same MDI child steps.
    ''' </summary>
    Private Sub PendingOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PendingOrderToolStripMenuItem.Click

        frmPendingOrders.MdiParent = Me

        PictureBox1.SendToBack()
        frmPendingOrders.BringToFront()
        frmPendingOrders.Dock = DockStyle.None
        frmPendingOrders.StartPosition = FormStartPosition.CenterScreen
        frmPendingOrders.Show()
        frmPendingOrders.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Returned orders window, same steps.
    ''' </summary>
    Private Sub RetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetToolStripMenuItem.Click

        frmReturnedOrders.MdiParent = Me

        PictureBox1.SendToBack()
        frmReturnedOrders.BringToFront()
        frmReturnedOrders.Dock = DockStyle.None
        frmReturnedOrders.StartPosition = FormStartPosition.CenterScreen
        frmReturnedOrders.Show()
        frmReturnedOrders.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Trade book window, same steps.
    ''' </summary>
    Private Sub TradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradeToolStripMenuItem.Click

        frmTradeBook.MdiParent = Me

        PictureBox1.SendToBack()
        frmTradeBook.BringToFront()
        frmTradeBook.Dock = DockStyle.None
        frmTradeBook.StartPosition = FormStartPosition.CenterScreen
        frmTradeBook.Show()
        frmTradeBook.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Submitted position transfer entries window, same steps.
    ''' </summary>
    Private Sub SubmittedPositionTransferEntriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmittedPositionTransferEntriesToolStripMenuItem.Click

        frmSubPosXfer.MdiParent = Me

        PictureBox1.SendToBack()
        frmSubPosXfer.BringToFront()
        frmSubPosXfer.Dock = DockStyle.None
        frmSubPosXfer.StartPosition = FormStartPosition.CenterScreen
        frmSubPosXfer.Show()
        frmSubPosXfer.WindowState = FormWindowState.Normal

    End Sub
    Private Sub ErrorRectificationEntryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub SubmittedErrorRectificationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmittedErrorRectificationToolStripMenuItem.Click

        ' Submitted error rectification window, same MDI child steps.
        frmSubEREntry.MdiParent = Me

        PictureBox1.SendToBack()
        frmSubEREntry.BringToFront()
        frmSubEREntry.Dock = DockStyle.None
        frmSubEREntry.StartPosition = FormStartPosition.CenterScreen
        frmSubEREntry.Show()
        frmSubEREntry.WindowState = FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' Position transfer entry window, same steps.
    ''' </summary>
    Private Sub PositionTransferEntryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PositionTransferEntryToolStripMenuItem.Click

        frmPosXferEntry.MdiParent = Me

        PictureBox1.SendToBack()
        frmPosXferEntry.BringToFront()
        frmPosXferEntry.Dock = DockStyle.None
        frmPosXferEntry.StartPosition = FormStartPosition.CenterScreen
        frmPosXferEntry.Show()
        frmPosXferEntry.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Client-wise position report window, same steps; calling Show again on an open window brings
    ''' it forward and restores it.
    ''' </summary>
    Private Sub ClientwisePositionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientwisePositionToolStripMenuItem.Click

        frmQR_ClientwisePosition.MdiParent = Me

        PictureBox1.SendToBack()
        frmQR_ClientwisePosition.BringToFront()
        frmQR_ClientwisePosition.Dock = DockStyle.None
        frmQR_ClientwisePosition.StartPosition = FormStartPosition.CenterScreen
        frmQR_ClientwisePosition.Show()
        frmQR_ClientwisePosition.WindowState = FormWindowState.Normal

    End Sub
End Class
