Option Strict Off
Option Explicit On

Partial Module Utility

#Region "Text"

    ''' <summary>
    ''' Left-aligns Str in a field of PadLen characters; a longer Str is cut to the field.
    ''' </summary>
    Public Function PadR(ByVal Str As String, ByVal PadLen As Integer) As String
        Return Left(Str, PadLen).PadRight(PadLen)
    End Function

    ''' <summary>
    ''' Right-aligns Str in a field of PadLen characters; a longer Str is cut to the field.
    ''' </summary>
    Public Function PadL(ByVal Str As String, ByVal PadLen As Integer) As String
        Return Left(Str, PadLen).PadLeft(PadLen)
    End Function

    ''' <summary>
    ''' Centres Str in a field of PadLen characters; an odd space left over goes to the right.
    ''' </summary>
    Public Function PadC(ByVal Str As String, ByVal PadLen As Integer) As String
        Str = Left(Str, PadLen)
        Return Str.PadLeft((PadLen + Str.Length) \ 2).PadRight(PadLen)
    End Function

    ''' <summary>
    ''' The workstation's time of day with TCorrection applied, as "HH:mm:ss".
    ''' </summary>
    Public Function GetCorrTime() As String
        Return GetNewTime(Format(Now, "HH:mm:ss"))
    End Function

    ''' <summary>
    ''' The time of day to the millisecond, as "HH:mm:ss.fff".
    ''' </summary>
    Public Function GetTick() As String
        Return Now.ToString("HH:mm:ss.fff")
    End Function

#End Region

#Region "Masters"

    ''' <summary>
    ''' The "|" separated records of a master file under PathStr. The file starts with its version
    ''' line and ends with a line starting with "#" and a closing line; a missing file has none.
    ''' </summary>
    Private Function ReadMasterRows(ByVal FileName As String) As String()
        Dim Rows As New List(Of String)
        If IO.File.Exists(PathStr & "\" & FileName) Then
            For Each Line As String In IO.File.ReadAllLines(PathStr & "\" & FileName).Skip(1)
                If Line.StartsWith("#") Then Exit For
                Rows.Add(Line)
            Next
        End If
        Return Rows.ToArray
    End Function

    ''' <summary>
    ''' Fills ProdArr from product.mas, one product per index from 1; slot 0 stays empty.
    ''' </summary>
    Public Sub FillProdArr()
        Dim Rows() As String = ReadMasterRows("product.mas")
        Dim Fld() As String

        ReDim ProdArr(Rows.Length)
        For Cnt As Integer = 1 To Rows.Length
            Fld = Rows(Cnt - 1).Split("|")
            ProdArr(Cnt).ProdId = Val(Fld(0))
            ProdArr(Cnt).ProdCode = Fld(2)
            ProdArr(Cnt).AssetId = Val(Fld(3))
            ProdArr(Cnt).AssetCode = Fld(4)
            ProdArr(Cnt).TickSize = Val(Fld(11))
            ProdArr(Cnt).PQFactStr = Fld(13)
            ProdArr(Cnt).TreadingUnit = Fld(14)
        Next
    End Sub

    ''' <summary>
    ''' The contracts of series.mas or seriesDC.mas, one per index from 1; slot 0 stays empty.
    ''' </summary>
    Private Function ReadSeriesFile(ByVal FileName As String) As SeriesDet()
        Dim Rows() As String = ReadMasterRows(FileName)
        Dim Fld() As String
        Dim Series(Rows.Length) As SeriesDet

        For Cnt As Integer = 1 To Rows.Length
            Fld = Rows(Cnt - 1).Split("|")
            With Series(Cnt)
                .ProdId = Val(Fld(0))
                .ProdType = Fld(1)
                .AssetId = Val(Fld(2))
                .ProdCode = Fld(3)
                .SeriesName = Fld(4)
                .SeriesCode = Fld(5)
                .SeriesId = Val(Fld(6))
                .SeriesType = Fld(7)
                .Multiplier = Val(Fld(8))
                .PriceDenom = Val(Fld(9))
                .MarketLot = Val(Fld(10))
                .Call_Put = Fld(12)
                .StrikePrice = Val(Fld(14))
                .NearSeriesId = Val(Fld(15))
                .FarSeriesId = Val(Fld(16))
                .SeriesStartDate = Fld(17)
                .SeriesExpDate = Fld(18)
                .DPRPerc_High = Val(Fld(19))
                .DPRPerc_Low = Val(Fld(20))
                .ContractMonth = Fld(21)
            End With
        Next
        Return Series
    End Function

    Public Sub FillSeriesArr()
        SeriesArr = ReadSeriesFile("series.mas")
    End Sub

    Public Sub FillSeriesDCArr()
        SeriesDCArr = ReadSeriesFile("seriesDC.mas")
    End Sub

    ''' <summary>
    ''' Fills InstClientArr with every line of inst.mas, the version line at 0 and the two closing
    ''' lines at the end included, so the clients are entries 1 to Length - 3.
    ''' </summary>
    Public Sub FillInstClientArr()
        Dim Lines() As String = {}
        Dim Fld() As String

        If IO.File.Exists(PathStr & "\inst.mas") Then Lines = IO.File.ReadAllLines(PathStr & "\inst.mas")
        ReDim InstClientArr(Lines.Length - 1)
        For Cnt As Integer = 0 To Lines.Length - 1
            Fld = (Lines(Cnt) & "||||").Split("|")
            InstClientArr(Cnt).ClientCode = Fld(0)
            InstClientArr(Cnt).ClientType = Fld(1)
            InstClientArr(Cnt).ClientName = Fld(2)
            InstClientArr(Cnt).ClrMemberCd = Fld(3)
            InstClientArr(Cnt).ClrMemberName = Fld(4)
        Next
    End Sub

    ''' <summary>
    ''' Fills SpotPriceArr from SPOTPRICE.TXT: asset|location|date|time|price in hundredths|trend.
    ''' </summary>
    Public Sub FillSpotPriceArr()
        Dim Lines() As String = {}
        Dim Fld() As String

        If IO.File.Exists(PathStr & "\SPOTPRICE.TXT") Then Lines = IO.File.ReadAllLines(PathStr & "\SPOTPRICE.TXT")
        ReDim SpotPriceArr(Lines.Length - 1)
        For Cnt As Integer = 0 To Lines.Length - 1
            Fld = Lines(Cnt).Split("|")
            With SpotPriceArr(Cnt)
                .AssetName = Fld(0)
                .Location = Fld(1)
                .Price = Val(Fld(4)) / 100
                .Trend = Fld(5)
                .DispStr = .AssetName.Trim & " " & .Location.Trim & " " & Format(.Price, "####0.00")
                .DispColor = IIf(.Trend = "D", Color.Red, IIf(.Trend = "U", Color.Green, Color.Blue))
            End With
        Next
    End Sub

    Public Function GetSeriesIdFromSeriesCode(ByVal SeriesCode As String) As Integer
        GetSeriesIdFromSeriesCode = -1
        For i As Integer = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(i).SeriesCode = SeriesCode Then
                GetSeriesIdFromSeriesCode = SeriesArr(i).SeriesId
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' SeriesArr indexes of the spread series that have SeriesId as their near or far leg.
    ''' </summary>
    Public Function FindSpreadSeriesArr(ByVal SeriesId As Integer) As Integer()
        Dim Idx As New List(Of Integer)
        For i As Integer = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(i).SeriesType = "S" And (SeriesArr(i).NearSeriesId = SeriesId Or SeriesArr(i).FarSeriesId = SeriesId) Then
                Idx.Add(i)
            End If
        Next
        Return Idx.ToArray
    End Function

#End Region

#Region "Settings"

    ''' <summary>
    ''' Loads the connection settings from DefSet.xml. Its Environment attribute picks the server
    ''' type; each entry carries a production and a test value.
    ''' </summary>
    Public Sub ReadDefTagSetXMLFile()
        Dim DefSettingCls As New DefaultSettings
        DefSettingCls.ReadSettings()
        ServerType = IIf(Val(DefSettingCls.tmpEnvType) = eCurrEvnt.TEST_SERVER, eCurrEvnt.TEST_SERVER, eCurrEvnt.PRODUCTION_SERVER)

        For Each Sett As Def_Setting In DefSettingCls.DefDet
            With Sett
                Select Case .ParameterTag
                    Case "HOST1"
                        IXTAVEL_Central_Trading_Server_IP = .DefVal_ProdServer
                        TNMCE_Central_Trading_Server_IP = .DefVal_TestServer
                    Case "URL1"
                        IXTAVEL_Central_Trading_Server_URL = .DefVal_ProdServer
                        TNMCE_Central_Trading_Server_URL = .DefVal_TestServer
                    Case "PORT1"
                        Port_Allocator_Port_No = Val(.DefVal_ProdServer)
                        TPort_Allocator_Port_No = Val(.DefVal_TestServer)
                    Case "MCAST"
                        IXTAVEL_Multicast_Group = .DefVal_ProdServer
                        TNMCE_Multicast_Group = .DefVal_TestServer
                    Case "MKTPIC"
                        Mkt_Pic_Mlt_Rec_IXTAVEL_Port = Val(.DefVal_ProdServer)
                        TMkt_Pic_Mlt_Rec_IXTAVEL_Port = Val(.DefVal_TestServer)
                    Case "SPOTTICK"
                        Spot_Tick_Mlt_Rec_IXTAVEL_Port = Val(.DefVal_ProdServer)
                        TSpot_Tick_Mlt_Rec_IXTAVEL_Port = Val(.DefVal_TestServer)
                    Case "FUTTICK"
                        Fut_Tick_Mlt_Rec_IXTAVEL_Port = Val(.DefVal_ProdServer)
                        TFut_Tick_Mlt_Rec_IXTAVEL_Port = Val(.DefVal_TestServer)
                    Case "TRADER"
                        Def_Trade_Id = .DefVal_ProdServer
                        TDef_Trade_Id = .DefVal_TestServer
                    Case "MEMBER"
                        Def_Trad_Mem_Id = .DefVal_ProdServer
                        TDef_Trad_Mem_Id = .DefVal_TestServer
                    Case "CLRMEMBER"
                        Def_Clr_Mem_Id = .DefVal_ProdServer
                        TDef_Clr_Mem_Id = .DefVal_TestServer
                    Case "LINKS"
                        gURL = IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, .DefVal_ProdServer, .DefVal_TestServer)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Takes the order submit key and the confirmation flags saved by the alert settings window:
    ''' OrderSubmitKey is "Alt-L only, Alt-L and Enter, Enter + Enter" as Y/N.
    ''' </summary>
    Public Sub ReadOrdKeyFromAlertMainFile()
        Dim AltSet As New AlertMainSettingsClass
        AltSet.ReadSettings()
        If AltSet.AltDet.Count = 0 Then Exit Sub

        Dim AltDet As AlertMainClass = AltSet.AltDet(0)
        Dim KeyArr() As String = AltDet.OrderSubmitKey.Split(",")
        Dim ConfArr() As String = AltDet.Confirmation.Split(",")

        If KeyArr(0) = "Y" Then OrdSubmitKey = eOrdSubmitKey.ALT_L
        If KeyArr(1) = "Y" Then OrdSubmitKey = eOrdSubmitKey.ENTER_ONLY
        If KeyArr(2) = "Y" Then OrdSubmitKey = eOrdSubmitKey.ENTER_ENTER
        InstAlertFlag = (ConfArr(1) = "Y")
        AlertBeepSound = (ConfArr(4) = "Y")
        SingleEnterOrderSubmission = (ConfArr(5) = "Y")
        If ConfArr.Length > 6 Then Start.ALOFlag_XML = (ConfArr(6) = "Y")
    End Sub

    ''' <summary>
    ''' Writes MWConfig.xml with one default market watch showing every column.
    ''' </summary>
    Public Sub CreateIsDefXMLFile()
        Dim MWSettings As New MarketWatchSettings
        Dim DefMW As New MWClass

        MakeMWColArr()
        DefMW.Name = "Default"
        DefMW.FROZENCOLS = "2"
        DefMW.ZOOMLEVEL = "1"
        DefMW.HEAD_ROW_FG_BG = "255,255,255,0,0,128"
        DefMW.NOR_ROW_FG_BG_ODD = "0,0,0,255,255,255"
        DefMW.NOR_ROW_FG_BG_EVEN = "0,0,0,245,245,245"
        DefMW.SEL_ROW_FG_BG = "255,255,255,70,130,180"
        DefMW.FONT = "Arial,Regular,9"
        DefMW.IS_DEFAULT = "Y"
        DefMW.BLANK_LINE_PRODUCT = "N"
        For Cnt As Integer = 0 To UBound(MWColArr)
            ' Description, name, fore colours (odd, selected, header), back colours (even,
            ' selected, header), width and the Y/N flag, as the configuration windows write them.
            DefMW.SetVal(MWColArr(Cnt).ColName, MWColArr(Cnt).ColDesc & "," & MWColArr(Cnt).ColName & _
                         ",0,0,0,255,255,255,255,255,255,245,245,245,70,130,180,0,0,128," & MWColArr(Cnt).ColWidth & ",N")
            DefMW.SEL_COLUMNS &= IIf(Cnt = 0, "", ",") & MWColArr(Cnt).ColName & "_1"
        Next
        MWSettings.AddElement(DefMW)
    End Sub

#End Region

#Region "Alerts"

    ''' <summary>
    ''' Adds one AlertSetArr entry per product of AlertGridSet.xml.
    ''' </summary>
    Public Sub ReadAlertSetToArr()
        Dim GridSet As New AlertSettingsGrid
        GridSet.ReadSettings()

        For Each Grd As AlertGrid_Settings In GridSet.DefDet
            ReDim Preserve AlertSetArr(AlertSetArr.Length)
            With AlertSetArr(AlertSetArr.Length - 1)
                .ProdCode = Grd.ProductName
                .PopupFlag = (Grd.DefAlertTicker = "Y")
                .ContArr1 = {IIf(Grd.ChkLTPL = "Y", 1, 0), Val(Grd.LTPL)}
                .ContArr2 = {IIf(Grd.ChkLTPM = "Y", 1, 0), Val(Grd.LTPM)}
                .ContArr3 = {IIf(Grd.ChkPriceM = "Y", 1, 0), Val(Grd.PriceM)}
                .ContArr4 = {IIf(Grd.ChkQtyM = "Y", 1, 0), Val(Grd.QtyM)}
                .ContArr5 = {IIf(Grd.ChkValM = "Y", 1, 0), Val(Grd.ValM)}
            End With
        Next
    End Sub

    Public Sub FiredAlertWriteToFile(ByVal AlertStr As String)
        My.Computer.FileSystem.WriteAllText(PathStr & "\FiredAlert.txt", AlertStr, True)
    End Sub

    Public Class AlertSeriesClass
    End Class

#End Region

#Region "Network"

    ''' <summary>
    ''' The first IPv4 address of a host name or address, or "" when it does not resolve.
    ''' </summary>
    Public Function GetIPAddress(ByVal URL As String) As String
        Try
            For Each Addr As System.Net.IPAddress In System.Net.Dns.GetHostAddresses(URL)
                If Addr.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then Return Addr.ToString
            Next
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    Public Sub CloseNIML()
        NIML_MsgBridge.StopMsgBridge()
    End Sub

    ''' <summary>
    ''' Fetches the updater from the links host into the program folder; False when that fails.
    ''' </summary>
    Public Function DownloadUpdateFiles() As Boolean
        Try
            Using Client As New System.Net.WebClient
                Client.DownloadFile("http://" & gURL & "/AppUpdater.exe", PathStr & "\AppUpdater.exe")
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

End Module
