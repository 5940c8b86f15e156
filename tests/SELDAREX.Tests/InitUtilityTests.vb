''' <summary>
''' The shared state and Utility members the download, the market watch, the alerts and the
''' printed slips rest on. Each test works in a folder of its own, set as PathStr.
''' </summary>
Public Class InitUtilityTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets a folder of its
    ''' own. The GUID in format N adds 32 hex digits with no dashes, so two runs never read one
    ''' another's master files.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "InitUtilityTests" & Guid.NewGuid.ToString("N"))
    ' What a program started by an earlier test held, given back when the test ends.
    Private ReadOnly ProgramPath As String = PathStr
    ''' <summary>
    ''' Field initializers run before the constructor body, so these capture the arrays the shared
    ''' fields pointed at before any Fill call in a test reassigns them. Dispose assigns the same
    ''' references back.
    ''' </summary>
    Private ReadOnly Products() As ProdDet = ProdArr, Series() As SeriesDet = SeriesArr, MarketWatch() As MWDet = MWArr, Spreads() As SpreadSeriesDet = SpreadSeriesArr
    Private ReadOnly InstClients() As InstClientDet = InstClientArr, SpotPrices() As SpotPriceDet = SpotPriceArr, AlertSets() As AlertSetDet = AlertSetArr

    ''' <summary>
    ''' With PathStr pointing at the empty folder, the Utility readers find only the files that a
    ''' test writes with WriteFile.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Dir)
        PathStr = Dir
    End Sub

    ''' <summary>
    ''' The folder is deleted with its contents first. Then PathStr and the seven arrays are set
    ''' back, so the next test does not see the state this test left.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
        PathStr = ProgramPath
        ProdArr = Products : SeriesArr = Series : MWArr = MarketWatch : SpreadSeriesArr = Spreads
        InstClientArr = InstClients : SpotPriceArr = SpotPrices : AlertSetArr = AlertSets
    End Sub

    ''' <summary>
    ''' Lines are joined with CRLF and one more CRLF closes the last line, so every record ends in a
    ''' line break, the closing ones included.
    ''' </summary>
    Private Sub WriteFile(ByVal Name As String, ByVal ParamArray Lines() As String)
        File.WriteAllText(Path.Combine(Dir, Name), String.Join(vbCrLf, Lines) & vbCrLf)
    End Sub

    ' product.mas and series.mas as saveProductList and saveContractList write them.
    Private Sub WriteMasters()
        ' One product record, code 11 with quantity unit 1 KG, sits between the first line and the
        ' two closing lines.
        WriteFile("product.mas", "8458",
                  "11|FU|GOLD|21|GOLD|C|0|1|1|C|1|5|0|1 KG|KG",
                  "#8458", "58700615")
        ' There are two futures series, 101 GOLDJUN and 102 GOLDJUL, and one spread, 103 of type
        ' S, whose record carries 101 and 102 as its legs. Each has price denominator 100 and tick
        ' 5.
        WriteFile("series.mas", "13912",
                  "11|FU|21|GOLD|Gold June|GOLDJUN|101|F|1|100|1|5| ||0|0|0|01-06-2024|30-06-2024|3|3|JUN24",
                  "11|FU|21|GOLD|Gold July|GOLDJUL|102|F|1|100|1|5| ||0|0|0|01-07-2024|31-07-2024|3|3|JUL24",
                  "11|FU|21|GOLD|Gold Jun-Jul|GOLDJUNJUL|103|S|1|100|1|5| ||0|101|102|01-06-2024|30-06-2024|3|3|JUN24",
                  "#13912", "3009447249")
    End Sub

    <Fact>
    Public Sub PaddingKeepsTheFieldWidth()
        ' PadR cuts a longer text to the width, so "ABCDEFG" at 5 gives "ABCDE". PadC puts the odd
        ' leftover space on the right: 5 - 2 = 3 spaces, one before and two after.
        Assert.Equal("AB   ", Utility.PadR("AB", 5))
        Assert.Equal("ABCDE", Utility.PadR("ABCDEFG", 5))
        Assert.Equal("   AB", Utility.PadL("AB", 5))
        Assert.Equal(" AB  ", Utility.PadC("AB", 5))
    End Sub

    <Fact>
    Public Sub DownloadedMastersFillTheArraysFromIndexOne()
        WriteMasters()
        Utility.FillProdArr()
        Utility.FillSeriesArr()

        ' Three records give length 4 because filling starts at index one. Slot 0 stays empty, so
        ' SeriesArr(2) is the second record, GOLDJUL.
        Assert.Equal(4, SeriesArr.Length)
        Assert.Equal("GOLDJUL", Utility.GetSeriesCode(102))
        Assert.Equal(100, SeriesArr(2).PriceDenom)
        Assert.Equal(5, Utility.FindTickSize(102))
        Assert.Equal("1 KG", Utility.GetProductPQF(11))
    End Sub

    <Fact>
    Public Sub MarketWatchRowsFollowTheSeriesAndTheirSpreads()
        WriteMasters()
        ' EnableSpreadFlag is set before FillMktWatchArr so that spread series 103 gets market
        ' watch row 3, after the futures rows 1 and 2.
        EnableSpreadFlag = True
        Utility.FillProdArr()
        Utility.FillSeriesArr()
        Utility.FillMktWatchArr()

        Assert.Equal(103, MWArr(3).SeriesId)
        Assert.Equal(5, MWArr(1).TickSize)
        Assert.Equal(101, SpreadSeriesArr(0).NrMthSeriesId)
        ' FindSpreadSeriesArr(102) returns {3}, the market watch index of the spread that has 102
        ' among its legs. SpreadSeriesArr(0) holds 101 as its near month leg.
        Assert.Equal({3}, Utility.FindSpreadSeriesArr(102))
    End Sub

    <Fact>
    Public Sub SpotPricesAreReadInHundredths()
        ' The price field 6123450 is read as hundredths, 6123450 / 100 = 61234.5. DispStr joins
        ' asset, location and the price with two decimals.
        WriteFile("SPOTPRICE.TXT", "GOLD|MUMBAI|01-06-2024|        |6123450|U")
        Utility.FillSpotPriceArr()

        Assert.Equal(61234.5D, SpotPriceArr(0).Price)
        Assert.Equal("GOLD MUMBAI 61234.50", SpotPriceArr(0).DispStr)
        Assert.Equal(0, Utility.FindAssetInSpotArr("GOLD", "MUMBAI"))
    End Sub

    <Fact>
    Public Sub InstitutionalClientsSitBetweenTheFrameLines()
        ' One client record, with its first line and its closing lines, gives four slots, and the
        ' client lands at index 1.
        WriteFile("inst.mas", "1", "INST01|I|First Institution|CM01|First Clearing Member", "#1", "0")
        Utility.FillInstClientArr()

        Assert.Equal(4, InstClientArr.Length)
        Assert.Equal("INST01", InstClientArr(1).ClientCode)
        Assert.Equal("CM01", InstClientArr(1).ClrMemberCd)
    End Sub

    <Fact>
    Public Sub ShippedSettingsPointAtThisMachine()
        ' The test output folder holds the settings file shipped with the tests. Its trailing
        ' separator is trimmed so that PathStr has the same form as the temp folder set in New.
        PathStr = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        Utility.ReadDefTagSetXMLFile()

        Assert.Equal(eCurrEvnt.PRODUCTION_SERVER, ServerType)
        Assert.Equal("127.0.0.1", IXTAVEL_Central_Trading_Server_IP)
        Assert.Equal("127.0.0.1", Utility.GetIPAddress(TNMCE_Central_Trading_Server_URL))
        Assert.Equal(15000, Port_Allocator_Port_No)
        Assert.Equal("239.1.1.1", IXTAVEL_Multicast_Group)
    End Sub

    <Fact>
    Public Sub SavedSubmitKeyAndFlagsAreTakenAtStart()
        Dim AltSet As New Utility.AlertMainSettingsClass
        ' AddElement saves the alert main settings to the file that ReadOrdKeyFromAlertMainFile
        ' reads. Here the submit key "Y,N,N" is expected to map to ALT_L, and the confirmation
        ' flags to turn on the beep and single-Enter submission.
        AltSet.AddElement(New Utility.AlertMainClass With {.Confirmation = "Y,N,N,N,Y,Y,N", .OrderSubmitKey = "Y,N,N"})
        Utility.ReadOrdKeyFromAlertMainFile()

        Assert.Equal(eOrdSubmitKey.ALT_L, OrdSubmitKey)
        Assert.True(AlertBeepSound)
        Assert.True(SingleEnterOrderSubmission)
    End Sub

    <Fact>
    Public Sub SavedAlertRuleFiresBelowItsPrice()
        WriteMasters()
        Utility.FillProdArr()
        Utility.FillSeriesArr()
        Dim GridSet As New Utility.AlertSettingsGrid
        GridSet.AddElement(New Utility.AlertGrid_Settings With {.ProductName = "GOLD", .DefAlertTicker = "Y", .ChkLTPL = "Y", .LTPL = "100"})
        ' AlertSetArr is emptied first, so the rule read from the grid settings is the only one
        ' checked.
        ReDim AlertSetArr(-1)
        Utility.ReadAlertSetToArr()

        Dim Popup As Boolean
        ' The price denominator is 100 from series.mas. So 9950 is 99.50, below the limit of 100
        ' on product GOLD, and the rule fires and sets Popup. 10050 is 100.50, which returns an
        ' empty string.
        Assert.Contains("Less Than 100.00", Utility.CheckAlertSetting(101, 9950, 1, 0, 0, Popup))
        Assert.True(Popup)
        Assert.Equal("", Utility.CheckAlertSetting(101, 10050, 1, 0, 0, Popup))
    End Sub

    <Fact>
    Public Sub MissingMarketWatchListGetsADefaultLayout()
        Utility.CreateIsDefXMLFile()

        Dim MW As Utility.MWClass = New Utility.MarketWatchSettings().GetDefElement()
        Assert.Equal("Default", MW.Name)
        Dim BuyPrice() As String = MW.BuyPrice.Split(",")
        ' GetDefElement reads the Default layout that was just written. The second-last item of
        ' its comma list for the buy price equals the width of market watch column 5.
        Assert.Equal(MWColArr(5).ColWidth.ToString, BuyPrice(BuyPrice.Length - 2))
    End Sub

End Class
