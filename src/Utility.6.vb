' Fills two module-level column-descriptor arrays, MWColArr and MWDCColArr, with hard-coded
' per-column metadata, and offers linear lookups over them by name or by ColCurrIdx. Both arrays
' must already be allocated large enough before MakeMWColArr1 or MakeMWDCColArr runs, because
' entries are written by fixed index. The ColCurrIdx values written into MWDCColArr match
' positions in MWColArr as MakeMWColArr1 lays it out, which is what links the two tables. Every
' lookup returns the first matching position or -1, so callers must check for -1 before indexing.
#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports com.ralvevel.ets.tt.ds
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Management
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO.Compression
#End Region

Partial Module Utility


#Region "MW Column Array (Detailed Contract)"
    ''' <summary>
    ''' Writes twenty descriptors, positions 0 to 19, so MWDCColArr needs an upper bound of at least
    ''' 19 or the first out-of-range write throws IndexOutOfRangeException; elements past 19, if
    ''' any, are left as they are. Each block sets the same twelve fields for one position, and
    ''' ColId equals the array position in every block, so a descriptor's ColId can index straight
    ''' back into MWDCColArr. Calling it again just rewrites the same values.
    ''' </summary>
    Public Function MakeMWDCColArr()
        MWDCColArr(0).ColId = 0
        MWDCColArr(0).ColName = "ContractId"
        MWDCColArr(0).ColDesc = "Contract Id"
        MWDCColArr(0).ColType = eMWColType.NUMERIC
        MWDCColArr(0).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(0).ColWidth() = 70
        ' ColCurrIdx matches the position of the same column in MWColArr as MakeMWColArr1 fills
        ' it: 2 is SeriesId there, and further down BuyPrice uses 5, SellPrice 8, ContractName 21
        ' (SeriesName) and AvgTrdPrice 30.
        MWDCColArr(0).ColCurrIdx = 2
        MWDCColArr(0).ColDataSize = 0
        MWDCColArr(0).ColDataType = "System.Int32"
        MWDCColArr(0).ColVisible = 1
        ' All twenty columns here get ColVisible 1; ColAllowDBNull is 0 for every static column
        ' and 1 for the dynamic ones, except VolTraded and ValTraded.
        MWDCColArr(0).ColAllowDBNull = 0
        ' ColScale stays 0 for ids, codes and text, is 4 for prices, Multiplier and AvgTrdPrice,
        ' and 2 only for ValTraded.
        MWDCColArr(0).ColScale = 0

        MWDCColArr(1).ColId = 1
        MWDCColArr(1).ColName = "ContractCode"
        MWDCColArr(1).ColDesc = "Contract Code"
        MWDCColArr(1).ColType = eMWColType.CHARACTER
        MWDCColArr(1).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(1).ColWidth() = 200
        MWDCColArr(1).ColCurrIdx = 1
        MWDCColArr(1).ColDataSize = 20
        MWDCColArr(1).ColDataType = "System.String"
        MWDCColArr(1).ColVisible = 1
        MWDCColArr(1).ColAllowDBNull = 0
        MWDCColArr(1).ColScale = 0

        MWDCColArr(2).ColId = 2
        MWDCColArr(2).ColName = "FContractId"
        MWDCColArr(2).ColDesc = "FContract Id"
        MWDCColArr(2).ColType = eMWColType.NUMERIC
        MWDCColArr(2).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(2).ColWidth() = 70
        ' FContractId repeats ColCurrIdx 2 from ContractId, and FContractCode below repeats 1 from
        ' ContractCode, so MWDCArrFindByCurrIdx(2) returns 0 and MWDCArrFindByCurrIdx(1) returns
        ' 1; positions 2 and 3 can never be reached through that lookup.
        MWDCColArr(2).ColCurrIdx = 2
        MWDCColArr(2).ColDataSize = 0
        MWDCColArr(2).ColDataType = "System.Int32"
        MWDCColArr(2).ColVisible = 1
        MWDCColArr(2).ColAllowDBNull = 0
        MWDCColArr(2).ColScale = 0

        MWDCColArr(3).ColId = 3
        MWDCColArr(3).ColName = "FContractCode"
        MWDCColArr(3).ColDesc = "Fut.Cont. Code"
        MWDCColArr(3).ColType = eMWColType.CHARACTER
        MWDCColArr(3).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(3).ColWidth() = 200
        MWDCColArr(3).ColCurrIdx = 1
        MWDCColArr(3).ColDataSize = 20
        MWDCColArr(3).ColDataType = "System.String"
        MWDCColArr(3).ColVisible = 1
        MWDCColArr(3).ColAllowDBNull = 0
        MWDCColArr(3).ColScale = 0

        MWDCColArr(4).ColId = 4
        MWDCColArr(4).ColName = "ProductCode"
        MWDCColArr(4).ColDesc = "Product Code"
        MWDCColArr(4).ColType = eMWColType.CHARACTER
        MWDCColArr(4).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(4).ColWidth() = 100
        MWDCColArr(4).ColCurrIdx = 3
        MWDCColArr(4).ColDataSize = 20
        MWDCColArr(4).ColDataType = "System.String"
        MWDCColArr(4).ColVisible = 1
        MWDCColArr(4).ColAllowDBNull = 0
        MWDCColArr(4).ColScale = 0

        MWDCColArr(5).ColId = 5
        MWDCColArr(5).ColName = "BuyPrice"
        MWDCColArr(5).ColDesc = "Buy Price"
        MWDCColArr(5).ColType = eMWColType.NUMERIC
        ' Price and quantity columns switch to DYNAMIC_VAL here, the same static/dynamic split
        ' these column names have in MWColArr.
        MWDCColArr(5).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(5).ColWidth() = 100
        MWDCColArr(5).ColCurrIdx = 5
        MWDCColArr(5).ColDataSize = 0
        MWDCColArr(5).ColDataType = "System.Decimal"
        MWDCColArr(5).ColVisible = 1
        MWDCColArr(5).ColAllowDBNull = 1
        MWDCColArr(5).ColScale = 4

        MWDCColArr(6).ColId = 6
        MWDCColArr(6).ColName = "BuyQty"
        MWDCColArr(6).ColDesc = "Buy Qty"
        MWDCColArr(6).ColType = eMWColType.NUMERIC
        MWDCColArr(6).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(6).ColWidth() = 50
        MWDCColArr(6).ColCurrIdx = 6
        ' ColDataSize is set only where ColDataType is System.String (20, 15, 100, 10 and so on);
        ' every Int32, Int16 or Decimal column carries 0.
        MWDCColArr(6).ColDataSize = 15
        MWDCColArr(6).ColDataType = "System.String"
        MWDCColArr(6).ColVisible = 1
        MWDCColArr(6).ColAllowDBNull = 1
        MWDCColArr(6).ColScale = 0

        MWDCColArr(7).ColId = 7
        MWDCColArr(7).ColName = "SellPrice"
        MWDCColArr(7).ColDesc = "Sell Price"
        MWDCColArr(7).ColType = eMWColType.NUMERIC
        MWDCColArr(7).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(7).ColWidth() = 100
        MWDCColArr(7).ColCurrIdx = 8
        MWDCColArr(7).ColDataSize = 0
        MWDCColArr(7).ColDataType = "System.Decimal"
        MWDCColArr(7).ColVisible = 1
        MWDCColArr(7).ColAllowDBNull = 1
        MWDCColArr(7).ColScale = 4

        MWDCColArr(8).ColId = 8
        MWDCColArr(8).ColName = "SellQty"
        MWDCColArr(8).ColDesc = "Sell Qty"
        MWDCColArr(8).ColType = eMWColType.NUMERIC
        MWDCColArr(8).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(8).ColWidth() = 50
        MWDCColArr(8).ColCurrIdx = 9
        MWDCColArr(8).ColDataSize = 15
        MWDCColArr(8).ColDataType = "System.String"
        MWDCColArr(8).ColVisible = 1
        MWDCColArr(8).ColAllowDBNull = 1
        MWDCColArr(8).ColScale = 0

        MWDCColArr(9).ColId = 9
        MWDCColArr(9).ColName = "LastTrdPrice"
        MWDCColArr(9).ColDesc = "Last Trade Price"
        MWDCColArr(9).ColType = eMWColType.NUMERIC
        MWDCColArr(9).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(9).ColWidth() = 100
        MWDCColArr(9).ColCurrIdx = 10
        MWDCColArr(9).ColDataSize = 0
        MWDCColArr(9).ColDataType = "System.Decimal"
        MWDCColArr(9).ColVisible = 1
        MWDCColArr(9).ColAllowDBNull = 1
        MWDCColArr(9).ColScale = 4

        MWDCColArr(10).ColId = 10
        MWDCColArr(10).ColName = "HighPrice"
        MWDCColArr(10).ColDesc = "High Price"
        MWDCColArr(10).ColType = eMWColType.NUMERIC
        MWDCColArr(10).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(10).ColWidth() = 100
        ' No entry in this table uses ColCurrIdx 11 or 12, the MWColArr positions of ClosePrice
        ' and DeviationPerc, so the numbering jumps from 10 to 13.
        MWDCColArr(10).ColCurrIdx = 13
        MWDCColArr(10).ColDataSize = 0
        MWDCColArr(10).ColDataType = "System.Decimal"
        MWDCColArr(10).ColVisible = 1
        MWDCColArr(10).ColAllowDBNull = 1
        MWDCColArr(10).ColScale = 4

        MWDCColArr(11).ColId = 11
        MWDCColArr(11).ColName = "LowPrice"
        MWDCColArr(11).ColDesc = "Low Price"
        MWDCColArr(11).ColType = eMWColType.NUMERIC
        MWDCColArr(11).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(11).ColWidth() = 100
        MWDCColArr(11).ColCurrIdx = 14
        MWDCColArr(11).ColDataSize = 0
        MWDCColArr(11).ColDataType = "System.Decimal"
        MWDCColArr(11).ColVisible = 1
        MWDCColArr(11).ColAllowDBNull = 1
        MWDCColArr(11).ColScale = 4

        MWDCColArr(12).ColId = 12
        MWDCColArr(12).ColName = "MarketLot"
        MWDCColArr(12).ColDesc = "Market Lot"
        MWDCColArr(12).ColType = eMWColType.NUMERIC
        MWDCColArr(12).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(12).ColWidth() = 70
        MWDCColArr(12).ColCurrIdx = 16
        MWDCColArr(12).ColDataSize = 0
        ' MarketLot is the only System.Int16 column, so any value above 32767 will not fit its
        ' declared type.
        MWDCColArr(12).ColDataType = "System.Int16"
        MWDCColArr(12).ColVisible = 1
        MWDCColArr(12).ColAllowDBNull = 0
        MWDCColArr(12).ColScale = 0

        MWDCColArr(13).ColId = 13
        MWDCColArr(13).ColName = "ContractName"
        MWDCColArr(13).ColDesc = "Contract Name"
        MWDCColArr(13).ColType = eMWColType.CHARACTER
        MWDCColArr(13).ColSubType = eMWColSubType.STATIC_VAL
        ' ContractName is the widest column in this table, 500 wide with a data size of 100, and
        ' its MWColArr counterpart is SeriesName at position 21.
        MWDCColArr(13).ColWidth() = 500
        MWDCColArr(13).ColCurrIdx = 21
        MWDCColArr(13).ColDataSize = 100
        MWDCColArr(13).ColDataType = "System.String"
        MWDCColArr(13).ColVisible = 1
        MWDCColArr(13).ColAllowDBNull = 0
        MWDCColArr(13).ColScale = 0

        MWDCColArr(14).ColId = 14
        MWDCColArr(14).ColName = "PQF"
        MWDCColArr(14).ColDesc = "PQF"
        MWDCColArr(14).ColType = eMWColType.CHARACTER
        MWDCColArr(14).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(14).ColWidth() = 75
        MWDCColArr(14).ColCurrIdx = 25
        MWDCColArr(14).ColDataSize = 10
        MWDCColArr(14).ColDataType = "System.String"
        MWDCColArr(14).ColVisible = 1
        MWDCColArr(14).ColAllowDBNull = 0
        MWDCColArr(14).ColScale = 0

        MWDCColArr(15).ColId = 15
        MWDCColArr(15).ColName = "TradingUnit"
        MWDCColArr(15).ColDesc = "Trading Unit"
        MWDCColArr(15).ColType = eMWColType.CHARACTER
        MWDCColArr(15).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(15).ColWidth() = 90
        MWDCColArr(15).ColCurrIdx = 26
        MWDCColArr(15).ColDataSize = 15
        MWDCColArr(15).ColDataType = "System.String"
        MWDCColArr(15).ColVisible = 1
        MWDCColArr(15).ColAllowDBNull = 0
        MWDCColArr(15).ColScale = 0

        MWDCColArr(16).ColId = 16
        MWDCColArr(16).ColName = "Multiplier"
        MWDCColArr(16).ColDesc = "Multiplier"
        MWDCColArr(16).ColType = eMWColType.NUMERIC
        MWDCColArr(16).ColSubType = eMWColSubType.STATIC_VAL
        MWDCColArr(16).ColWidth() = 120
        MWDCColArr(16).ColCurrIdx = 27
        MWDCColArr(16).ColDataSize = 0
        MWDCColArr(16).ColDataType = "System.Decimal"
        MWDCColArr(16).ColVisible = 1
        MWDCColArr(16).ColAllowDBNull = 0
        MWDCColArr(16).ColScale = 4

        MWDCColArr(17).ColId = 17
        MWDCColArr(17).ColName = "VolTraded"
        MWDCColArr(17).ColDesc = "Vol. Traded"
        MWDCColArr(17).ColType = eMWColType.NUMERIC
        MWDCColArr(17).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(17).ColWidth() = 90
        MWDCColArr(17).ColCurrIdx = 28
        MWDCColArr(17).ColDataSize = 0
        MWDCColArr(17).ColDataType = "System.Int32"
        MWDCColArr(17).ColVisible = 1
        ' VolTraded and ValTraded are the only dynamic columns here that have ColAllowDBNull set
        ' to 0.
        MWDCColArr(17).ColAllowDBNull = 0
        MWDCColArr(17).ColScale = 0

        MWDCColArr(18).ColId = 18
        MWDCColArr(18).ColName = "ValTraded"
        MWDCColArr(18).ColDesc = "Val. Traded"
        MWDCColArr(18).ColType = eMWColType.NUMERIC
        MWDCColArr(18).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(18).ColWidth() = 100
        MWDCColArr(18).ColCurrIdx = 29
        MWDCColArr(18).ColDataSize = 0
        MWDCColArr(18).ColDataType = "System.Decimal"
        MWDCColArr(18).ColVisible = 1
        MWDCColArr(18).ColAllowDBNull = 0
        ' ValTraded is the one Decimal column with scale 2; the other Decimal columns (the prices,
        ' Multiplier, AvgTrdPrice) all use 4.
        MWDCColArr(18).ColScale = 2

        MWDCColArr(19).ColId = 19
        MWDCColArr(19).ColName = "AvgTrdPrice"
        MWDCColArr(19).ColDesc = "Avg. Trade Price"
        MWDCColArr(19).ColType = eMWColType.NUMERIC
        MWDCColArr(19).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWDCColArr(19).ColWidth() = 100
        MWDCColArr(19).ColCurrIdx = 30
        MWDCColArr(19).ColDataSize = 0
        MWDCColArr(19).ColDataType = "System.Decimal"
        MWDCColArr(19).ColVisible = 1
        MWDCColArr(19).ColAllowDBNull = 1
        MWDCColArr(19).ColScale = 4

    End Function

    ''' <summary>
    ''' Returns the position of the first MWColArr entry whose ColName equals pColName ignoring
    ''' case, or -1 when nothing matches. After MakeMWColArr1, "buyprice" gives 5 and an unknown
    ''' name gives -1; an empty array also gives -1 because the loop body never runs.
    ''' </summary>
    Public Function MWArrFindByColName(ByVal pColName As String) As Integer
        Dim vRetVal = -1
        Dim i As Integer = 0

        ' GetLength(0) bounds the search by the array's real size, so entries beyond those
        ' MakeMWColArr1 writes are searched as well.
        For i = 0 To MWColArr.GetLength(0) - 1
            ' UCase on both sides makes the match case-insensitive, and Exit For stops at the
            ' first hit, so with duplicate names the lowest position wins.
            If UCase(MWColArr(i).ColName) = UCase(pColName) Then
                vRetVal = i
                Exit For
            End If
        Next i

        Return vRetVal
    End Function

    ''' <summary>
    ''' Same search as MWArrFindByColName but over MWDCColArr: after MakeMWDCColArr "BuyPrice" also
    ''' gives 5, while "SeriesCode" gives -1 because this table calls that column ContractCode.
    ''' </summary>
    Public Function MWDCArrFindByColName(ByVal pColName As String) As Integer
        Dim vRetVal = -1
        Dim i As Integer = 0

        For i = 0 To MWDCColArr.GetLength(0) - 1
            If UCase(MWDCColArr(i).ColName) = UCase(pColName) Then
                vRetVal = i
                Exit For
            End If
        Next i

        Return vRetVal
    End Function

    ''' <summary>
    ''' Returns the first MWColArr position whose ColCurrIdx equals pCurrIdx, or -1. MakeMWColArr1
    ''' never assigns ColCurrIdx, so the result depends on whatever that field already holds.
    ''' </summary>
    Public Function MWArrFindByCurrIdx(ByVal pCurrIdx As Integer) As Integer
        Dim vRetVal = -1
        Dim i As Integer = 0

        For i = 0 To MWColArr.GetLength(0) - 1
            If MWColArr(i).ColCurrIdx = pCurrIdx Then
                vRetVal = i
                Exit For
            End If
        Next i

        Return vRetVal
    End Function

    ''' <summary>
    ''' Maps an MWColArr position back to the MWDCColArr row that refers to it: 8 gives 7
    ''' (SellPrice), 30 gives 19 (AvgTrdPrice), and 11 gives -1 because no row here refers to
    ''' ClosePrice.
    ''' </summary>
    Public Function MWDCArrFindByCurrIdx(ByVal pCurrIdx As Integer) As Integer
        Dim vRetVal = -1
        Dim i As Integer = 0

        For i = 0 To MWDCColArr.GetLength(0) - 1
            ' First match wins, which decides the result for the repeated values 1 and 2 that
            ' MakeMWDCColArr assigns.
            If MWDCColArr(i).ColCurrIdx = pCurrIdx Then
                vRetVal = i
                Exit For
            End If
        Next i

        Return vRetVal
    End Function
#End Region

    ''' <summary>
    ''' Writes positions 0 to 30, so MWColArr needs an upper bound of at least 30. Only ColId,
    ''' ColName, ColDesc, ColType, ColSubType and ColWidth are set; ColCurrIdx, data type, data
    ''' size, visibility, nullability and scale are left untouched, unlike in MakeMWDCColArr. ColId
    ''' equals the array position in every entry.
    ''' </summary>
    Public Function MakeMWColArr1()
        MWColArr(0).ColId = 0
        MWColArr(0).ColName = "SeriesType"
        MWColArr(0).ColDesc = "Series Type"
        MWColArr(0).ColType = eMWColType.CHARACTER
        MWColArr(0).ColSubType = eMWColSubType.STATIC_VAL
        ' At width 20, SeriesType is the narrowest column in either table.
        MWColArr(0).ColWidth() = 20

        MWColArr(1).ColId = 1
        MWColArr(1).ColName = "SeriesCode"
        MWColArr(1).ColDesc = "Series Code"
        MWColArr(1).ColType = eMWColType.CHARACTER
        MWColArr(1).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(1).ColWidth() = 100

        MWColArr(2).ColId = 2
        MWColArr(2).ColName = "SeriesId"
        MWColArr(2).ColDesc = "Series Id"
        MWColArr(2).ColType = eMWColType.NUMERIC
        MWColArr(2).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(2).ColWidth() = 70

        MWColArr(3).ColId = 3
        MWColArr(3).ColName = "ProductCode"
        MWColArr(3).ColDesc = "Product Code"
        MWColArr(3).ColType = eMWColType.CHARACTER
        MWColArr(3).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(3).ColWidth() = 100

        MWColArr(4).ColId = 4
        MWColArr(4).ColName = "BuySpread"
        MWColArr(4).ColDesc = "Buy Spread"
        MWColArr(4).ColType = eMWColType.NUMERIC
        ' BuySpread here and SellSpread at position 7 have no counterpart in MWDCColArr, since no
        ' ColCurrIdx there is 4 or 7.
        MWColArr(4).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(4).ColWidth() = 100

        MWColArr(5).ColId = 5
        MWColArr(5).ColName = "BuyPrice"
        MWColArr(5).ColDesc = "Buy Price"
        MWColArr(5).ColType = eMWColType.NUMERIC
        MWColArr(5).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(5).ColWidth() = 100

        MWColArr(6).ColId = 6
        MWColArr(6).ColName = "BuyQty"
        MWColArr(6).ColDesc = "Buy Qty"
        MWColArr(6).ColType = eMWColType.NUMERIC
        MWColArr(6).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(6).ColWidth() = 50

        MWColArr(7).ColId = 7
        MWColArr(7).ColName = "SellSpread"
        MWColArr(7).ColDesc = "Sell Spread"
        MWColArr(7).ColType = eMWColType.NUMERIC
        MWColArr(7).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(7).ColWidth() = 100

        MWColArr(8).ColId = 8
        MWColArr(8).ColName = "SellPrice"
        MWColArr(8).ColDesc = "Sell Price"
        MWColArr(8).ColType = eMWColType.NUMERIC
        MWColArr(8).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(8).ColWidth() = 100

        MWColArr(9).ColId = 9
        MWColArr(9).ColName = "SellQty"
        MWColArr(9).ColDesc = "Sell Qty"
        MWColArr(9).ColType = eMWColType.NUMERIC
        MWColArr(9).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(9).ColWidth() = 50

        MWColArr(10).ColId = 10
        MWColArr(10).ColName = "LastTrdPrice"
        MWColArr(10).ColDesc = "Last Trade Price"
        MWColArr(10).ColType = eMWColType.NUMERIC
        MWColArr(10).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(10).ColWidth() = 100

        MWColArr(11).ColId = 11
        MWColArr(11).ColName = "ClosePrice"
        MWColArr(11).ColDesc = "Close Price"
        MWColArr(11).ColType = eMWColType.NUMERIC
        ' ClosePrice is numeric but STATIC_VAL, as are SeriesId, CostOfCarry, MarketLot,
        ' AssetValue, PrevOpenInt and Multiplier, so being numeric does not make a column dynamic.
        MWColArr(11).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(11).ColWidth() = 100

        MWColArr(12).ColId = 12
        MWColArr(12).ColName = "DeviationPerc"
        MWColArr(12).ColDesc = "Deviation %"
        MWColArr(12).ColType = eMWColType.NUMERIC
        ' DeviationPerc, like ChangeInOpenInt at 24, is a dynamic numeric column that no
        ' MWDCColArr row refers to through ColCurrIdx.
        MWColArr(12).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(12).ColWidth() = 100

        MWColArr(13).ColId = 13
        MWColArr(13).ColName = "HighPrice"
        MWColArr(13).ColDesc = "High Price"
        MWColArr(13).ColType = eMWColType.NUMERIC
        MWColArr(13).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(13).ColWidth() = 100

        MWColArr(14).ColId = 14
        MWColArr(14).ColName = "LowPrice"
        MWColArr(14).ColDesc = "Low Price"
        MWColArr(14).ColType = eMWColType.NUMERIC
        MWColArr(14).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(14).ColWidth() = 100

        MWColArr(15).ColId = 15
        MWColArr(15).ColName = "CostOfCarry"
        MWColArr(15).ColDesc = "Cost Of Carry"
        MWColArr(15).ColType = eMWColType.NUMERIC
        MWColArr(15).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(15).ColWidth() = 80

        MWColArr(16).ColId = 16
        MWColArr(16).ColName = "MarketLot"
        MWColArr(16).ColDesc = "Market Lot"
        MWColArr(16).ColType = eMWColType.NUMERIC
        MWColArr(16).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(16).ColWidth() = 70

        MWColArr(17).ColId = 17
        MWColArr(17).ColName = "ProductType"
        MWColArr(17).ColDesc = "Prod. Type"
        MWColArr(17).ColType = eMWColType.CHARACTER
        MWColArr(17).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(17).ColWidth() = 60

        MWColArr(18).ColId = 18
        MWColArr(18).ColName = "Maturity"
        MWColArr(18).ColDesc = "Maturity"
        MWColArr(18).ColType = eMWColType.CHARACTER
        MWColArr(18).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(18).ColWidth() = 75

        MWColArr(19).ColId = 19
        MWColArr(19).ColName = "AssetCode"
        MWColArr(19).ColDesc = "Asset Code"
        MWColArr(19).ColType = eMWColType.CHARACTER
        MWColArr(19).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(19).ColWidth() = 100

        MWColArr(20).ColId = 20
        MWColArr(20).ColName = "AssetValue"
        MWColArr(20).ColDesc = "Asset Value"
        MWColArr(20).ColType = eMWColType.NUMERIC
        MWColArr(20).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(20).ColWidth() = 100

        MWColArr(21).ColId = 21
        MWColArr(21).ColName = "SeriesName"
        MWColArr(21).ColDesc = "Series Name"
        MWColArr(21).ColType = eMWColType.CHARACTER
        MWColArr(21).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(21).ColWidth() = 250

        MWColArr(22).ColId = 22
        MWColArr(22).ColName = "PrevOpenInt"
        MWColArr(22).ColDesc = "Prev. Open Int."
        MWColArr(22).ColType = eMWColType.NUMERIC
        MWColArr(22).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(22).ColWidth() = 90

        MWColArr(23).ColId = 23
        MWColArr(23).ColName = "OpenInt"
        MWColArr(23).ColDesc = "Open Int."
        MWColArr(23).ColType = eMWColType.NUMERIC
        MWColArr(23).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(23).ColWidth() = 75

        MWColArr(24).ColId = 24
        MWColArr(24).ColName = "ChangeInOpenInt"
        MWColArr(24).ColDesc = "Change in Open Int."
        MWColArr(24).ColType = eMWColType.NUMERIC
        MWColArr(24).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(24).ColWidth() = 90

        MWColArr(25).ColId = 25
        MWColArr(25).ColName = "PQF"
        MWColArr(25).ColDesc = "PQF"
        MWColArr(25).ColType = eMWColType.CHARACTER
        MWColArr(25).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(25).ColWidth() = 75

        MWColArr(26).ColId = 26
        MWColArr(26).ColName = "TradingUnit"
        MWColArr(26).ColDesc = "Trading Unit"
        MWColArr(26).ColType = eMWColType.CHARACTER
        MWColArr(26).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(26).ColWidth() = 90

        MWColArr(27).ColId = 27
        MWColArr(27).ColName = "Multiplier"
        MWColArr(27).ColDesc = "Multiplier"
        MWColArr(27).ColType = eMWColType.NUMERIC
        MWColArr(27).ColSubType = eMWColSubType.STATIC_VAL
        ' Multiplier is 80 wide here but 120 in MWDCColArr, so each table sets its own widths.
        MWColArr(27).ColWidth() = 80

        MWColArr(28).ColId = 28
        MWColArr(28).ColName = "VolTraded"
        MWColArr(28).ColDesc = "Vol. Traded"
        MWColArr(28).ColType = eMWColType.NUMERIC
        MWColArr(28).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(28).ColWidth() = 90

        MWColArr(29).ColId = 29
        MWColArr(29).ColName = "ValTraded"
        MWColArr(29).ColDesc = "Val. Traded"
        MWColArr(29).ColType = eMWColType.NUMERIC
        MWColArr(29).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(29).ColWidth() = 100

        ' AvgTrdPrice at position 30 is the last entry and the highest ColCurrIdx that
        ' MakeMWDCColArr refers to.
        MWColArr(30).ColId = 30
        MWColArr(30).ColName = "AvgTrdPrice"
        MWColArr(30).ColDesc = "Avg. Trade Price"
        MWColArr(30).ColType = eMWColType.NUMERIC
        MWColArr(30).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(30).ColWidth() = 100
    End Function

End Module
