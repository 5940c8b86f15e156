Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports System.Net.Mail
Imports System.Drawing.Printing

Partial Module Utility

    ''' <summary>
    ''' Fills entries 0 through 30 of MWColArr, one per market-watch column. MWColArr must already
    ''' have room for index 30. A shorter array throws IndexOutOfRangeException at the first missing
    ''' index, and the entries set before it keep their new values. Every entry assigns the same
    ''' eleven fields, so a new column should set all of them and use the next index, 31.
    ''' </summary>
    Public Function MakeMWColArr()

        ' ColId and ColCurrIdx both start equal to the array index for every entry. Right after
        ' this call, the current order therefore matches the order 0..30 written here.
        MWColArr(0).ColId = 0
        ' ColName values are distinct across all 31 entries and contain no spaces, while ColDesc
        ' holds the spaced, readable text. The method never checks for duplicates, so a new column
        ' has to pick a ColName that no other entry uses.
        MWColArr(0).ColName = "ContractType"
        MWColArr(0).ColDesc = "Contract Type"
        ' ColType and ColDataType are set independently and do not always agree. BuySpread,
        ' BuyQty, SellSpread and SellQty are NUMERIC but stored as String, and Maturity is
        ' CHARACTER but stored as DateTime. Code that branches on one of these fields should not
        ' infer the other from it.
        MWColArr(0).ColType = eMWColType.CHARACTER
        MWColArr(0).ColSubType = eMWColSubType.STATIC_VAL
        ' ColWidth runs from 20 on this entry, the narrowest, up to 500 on ContractName, the
        ' widest. The values are plain integers, and no unit is stated for them.
        MWColArr(0).ColWidth = 20
        MWColArr(0).ColCurrIdx = 0
        ' ColDataType stores the type as text, not as a Type object. Type.ToString gives the
        ' namespace-qualified name, here "System.String", so anything matching against this field
        ' must use that same full-name form.
        MWColArr(0).ColDataType = GetType(System.String).ToString
        ' ColDataSize is nonzero only on String columns, ranging from 1 here to 100 for
        ' ContractName. Every Int32, Int16, Decimal and DateTime column carries 0.
        MWColArr(0).ColDataSize = 1
        ' ColVisible is True on all 31 entries, so every column starts out shown.
        MWColArr(0).ColVisible = True
        ' Every CHARACTER column is STATIC_VAL and marked not nullable. Nullability among the
        ' NUMERIC columns varies and is set per entry.
        MWColArr(0).ColAllowDBNull = False
        ' Non-Decimal columns still assign ColScale explicitly as 0. As a result no field of any
        ' entry is left holding whatever value it had before the call.
        MWColArr(0).ColScale = 0

        MWColArr(1).ColId = 1
        MWColArr(1).ColName = "ContractCode"
        MWColArr(1).ColDesc = "Contract Code"
        MWColArr(1).ColType = eMWColType.CHARACTER
        MWColArr(1).ColSubType = eMWColSubType.STATIC_VAL
        ' ContractCode and UnderlyingCode share a width of 200 and a data size of 20, so the two
        ' code columns are sized alike.
        MWColArr(1).ColWidth = 200
        MWColArr(1).ColCurrIdx = 1
        ' From this entry on, ColDataSize is written before ColDataType, the reverse of entry 0.
        ' The fields are independent, so this order has no effect on the result.
        MWColArr(1).ColDataSize = 20
        MWColArr(1).ColDataType = GetType(System.String).ToString
        MWColArr(1).ColVisible = True
        MWColArr(1).ColAllowDBNull = False
        MWColArr(1).ColScale = 0

        MWColArr(2).ColId = 2
        MWColArr(2).ColName = "ContractId"
        MWColArr(2).ColDesc = "Contract Id"
        ' ContractId is one of only five NUMERIC columns marked not nullable, alongside MarketLot,
        ' Multiplier, VolTraded and ValTraded. The other seventeen NUMERIC columns allow DBNull.
        MWColArr(2).ColType = eMWColType.NUMERIC
        MWColArr(2).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(2).ColWidth = 70
        MWColArr(2).ColCurrIdx = 2
        MWColArr(2).ColDataSize = 0
        MWColArr(2).ColDataType = GetType(System.Int32).ToString
        MWColArr(2).ColVisible = True
        MWColArr(2).ColAllowDBNull = False
        MWColArr(2).ColScale = 0

        MWColArr(3).ColId = 3
        MWColArr(3).ColName = "ProductCode"
        MWColArr(3).ColDesc = "Product Code"
        MWColArr(3).ColType = eMWColType.CHARACTER
        MWColArr(3).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(3).ColWidth = 100
        MWColArr(3).ColCurrIdx = 3
        MWColArr(3).ColDataSize = 20
        MWColArr(3).ColDataType = GetType(System.String).ToString
        MWColArr(3).ColVisible = True
        MWColArr(3).ColAllowDBNull = False
        MWColArr(3).ColScale = 0

        MWColArr(4).ColId = 4
        MWColArr(4).ColName = "BuySpread"
        MWColArr(4).ColDesc = "Buy Spread"
        MWColArr(4).ColType = eMWColType.NUMERIC
        ' The buy side takes indexes 4 to 6 and the sell side 7 to 9, each in the order spread,
        ' price, quantity. Each sell column therefore sits three past its buy partner: BuyPrice at
        ' 5 plus 3 gives SellPrice at 8.
        MWColArr(4).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(4).ColWidth = 100
        MWColArr(4).ColCurrIdx = 4
        ' BuySpread is NUMERIC, yet its ColDataType is String. It therefore records a size of 15
        ' characters and keeps ColScale at 0.
        MWColArr(4).ColDataSize = 15
        MWColArr(4).ColDataType = GetType(System.String).ToString
        MWColArr(4).ColVisible = True
        MWColArr(4).ColAllowDBNull = True
        MWColArr(4).ColScale = 0

        MWColArr(5).ColId = 5
        MWColArr(5).ColName = "BuyPrice"
        MWColArr(5).ColDesc = "Buy Price"
        MWColArr(5).ColType = eMWColType.NUMERIC
        MWColArr(5).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(5).ColWidth = 100
        MWColArr(5).ColCurrIdx = 5
        MWColArr(5).ColDataSize = 0
        MWColArr(5).ColDataType = GetType(System.Decimal).ToString
        MWColArr(5).ColVisible = True
        MWColArr(5).ColAllowDBNull = True
        ' ColScale is the number of decimal places. The Decimal price columns use 4, e.g.
        ' 1234.5678. DeviationPerc, CostOfCarry, UnderlyingValue and ValTraded use 2, e.g. 12.35.
        ' Every non-Decimal column uses 0.
        MWColArr(5).ColScale = 4

        MWColArr(6).ColId = 6
        MWColArr(6).ColName = "BuyQty"
        MWColArr(6).ColDesc = "Buy Qty"
        MWColArr(6).ColType = eMWColType.NUMERIC
        MWColArr(6).ColSubType = eMWColSubType.DYNAMIC_VAL
        ' BuyQty and SellQty get a width of 50, the narrowest after ContractType's 20. Their
        ' ColDataSize of 15 matches the spread columns, not the price columns, which record 0.
        MWColArr(6).ColWidth = 50
        MWColArr(6).ColCurrIdx = 6
        MWColArr(6).ColDataSize = 15
        MWColArr(6).ColDataType = GetType(System.String).ToString
        MWColArr(6).ColVisible = True
        MWColArr(6).ColAllowDBNull = True
        MWColArr(6).ColScale = 0

        MWColArr(7).ColId = 7
        MWColArr(7).ColName = "SellSpread"
        MWColArr(7).ColDesc = "Sell Spread"
        MWColArr(7).ColType = eMWColType.NUMERIC
        ' SellSpread repeats BuySpread field for field, except for ColId, ColName, ColDesc and
        ' ColCurrIdx. Keeping the pair consistent means editing both entries.
        MWColArr(7).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(7).ColWidth = 100
        MWColArr(7).ColCurrIdx = 7
        MWColArr(7).ColDataSize = 15
        MWColArr(7).ColDataType = GetType(System.String).ToString
        MWColArr(7).ColVisible = True
        MWColArr(7).ColAllowDBNull = True
        MWColArr(7).ColScale = 0

        MWColArr(8).ColId = 8
        MWColArr(8).ColName = "SellPrice"
        MWColArr(8).ColDesc = "Sell Price"
        MWColArr(8).ColType = eMWColType.NUMERIC
        MWColArr(8).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(8).ColWidth = 100
        MWColArr(8).ColCurrIdx = 8
        MWColArr(8).ColDataSize = 0
        ' SellPrice matches BuyPrice in every descriptive field: Decimal, scale 4, nullable,
        ' DYNAMIC_VAL and width 100.
        MWColArr(8).ColDataType = GetType(System.Decimal).ToString
        MWColArr(8).ColVisible = True
        MWColArr(8).ColAllowDBNull = True
        MWColArr(8).ColScale = 4

        MWColArr(9).ColId = 9
        MWColArr(9).ColName = "SellQty"
        MWColArr(9).ColDesc = "Sell Qty"
        MWColArr(9).ColType = eMWColType.NUMERIC
        MWColArr(9).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(9).ColWidth = 50
        MWColArr(9).ColCurrIdx = 9
        MWColArr(9).ColDataSize = 15
        MWColArr(9).ColDataType = GetType(System.String).ToString
        MWColArr(9).ColVisible = True
        MWColArr(9).ColAllowDBNull = True
        MWColArr(9).ColScale = 0

        MWColArr(10).ColId = 10
        ' The ColName abbreviates the word as Trd, while the ColDesc spells out "Last Trade
        ' Price". The two strings differ, so matching on one will not find the other.
        MWColArr(10).ColName = "LastTrdPrice"
        MWColArr(10).ColDesc = "Last Trade Price"
        MWColArr(10).ColType = eMWColType.NUMERIC
        MWColArr(10).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(10).ColWidth = 100
        MWColArr(10).ColCurrIdx = 10
        MWColArr(10).ColDataSize = 0
        MWColArr(10).ColDataType = GetType(System.Decimal).ToString
        MWColArr(10).ColVisible = True
        MWColArr(10).ColAllowDBNull = True
        MWColArr(10).ColScale = 4

        MWColArr(11).ColId = 11
        MWColArr(11).ColName = "ClosePrice"
        MWColArr(11).ColDesc = "Close Price"
        MWColArr(11).ColType = eMWColType.NUMERIC
        ' ClosePrice is the only price column marked STATIC_VAL. The buy, sell, last, high, low
        ' and average price columns are all DYNAMIC_VAL.
        MWColArr(11).ColSubType = eMWColSubType.STATIC_VAL
        ' ClosePrice keeps the width of 100, the Decimal type, the scale of 4 and the nullability
        ' of the dynamic price columns. Only ColSubType sets it apart from them.
        MWColArr(11).ColWidth = 100
        MWColArr(11).ColCurrIdx = 11
        MWColArr(11).ColDataSize = 0
        MWColArr(11).ColDataType = GetType(System.Decimal).ToString
        MWColArr(11).ColVisible = True
        MWColArr(11).ColAllowDBNull = True
        MWColArr(11).ColScale = 4

        MWColArr(12).ColId = 12
        MWColArr(12).ColName = "DeviationPerc"
        ' The ColDesc uses a percent sign where the ColName spells "Perc". Any text comparison has
        ' to use the right one of the two forms.
        MWColArr(12).ColDesc = "Deviation %"
        MWColArr(12).ColType = eMWColType.NUMERIC
        MWColArr(12).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(12).ColWidth = 100
        MWColArr(12).ColCurrIdx = 12
        MWColArr(12).ColDataSize = 0
        MWColArr(12).ColDataType = GetType(System.Decimal).ToString
        MWColArr(12).ColVisible = True
        MWColArr(12).ColAllowDBNull = True
        MWColArr(12).ColScale = 2

        MWColArr(13).ColId = 13
        ' HighPrice and LowPrice sit at adjacent indexes 13 and 14. Apart from their ids, names,
        ' descriptions and positions, their field values are identical.
        MWColArr(13).ColName = "HighPrice"
        MWColArr(13).ColDesc = "High Price"
        MWColArr(13).ColType = eMWColType.NUMERIC
        MWColArr(13).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(13).ColWidth = 100
        MWColArr(13).ColCurrIdx = 13
        MWColArr(13).ColDataSize = 0
        MWColArr(13).ColDataType = GetType(System.Decimal).ToString
        MWColArr(13).ColVisible = True
        MWColArr(13).ColAllowDBNull = True
        MWColArr(13).ColScale = 4

        MWColArr(14).ColId = 14
        MWColArr(14).ColName = "LowPrice"
        MWColArr(14).ColDesc = "Low Price"
        MWColArr(14).ColType = eMWColType.NUMERIC
        MWColArr(14).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(14).ColWidth = 100
        MWColArr(14).ColCurrIdx = 14
        MWColArr(14).ColDataSize = 0
        MWColArr(14).ColDataType = GetType(System.Decimal).ToString
        MWColArr(14).ColVisible = True
        MWColArr(14).ColAllowDBNull = True
        MWColArr(14).ColScale = 4

        MWColArr(15).ColId = 15
        MWColArr(15).ColName = "CostOfCarry"
        MWColArr(15).ColDesc = "Cost Of Carry"
        MWColArr(15).ColType = eMWColType.NUMERIC
        MWColArr(15).ColSubType = eMWColSubType.STATIC_VAL
        ' CostOfCarry has a width of 80, narrower than the 100 used by most Decimal columns.
        ' Multiplier, at 120, is the widest Decimal column.
        MWColArr(15).ColWidth = 80
        MWColArr(15).ColCurrIdx = 15
        MWColArr(15).ColDataSize = 0
        MWColArr(15).ColDataType = GetType(System.Decimal).ToString
        MWColArr(15).ColVisible = True
        MWColArr(15).ColAllowDBNull = True
        MWColArr(15).ColScale = 2

        MWColArr(16).ColId = 16
        MWColArr(16).ColName = "MarketLot"
        MWColArr(16).ColDesc = "Market Lot"
        MWColArr(16).ColType = eMWColType.NUMERIC
        MWColArr(16).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(16).ColWidth = 70
        MWColArr(16).ColCurrIdx = 16
        MWColArr(16).ColDataSize = 0
        ' MarketLot is the only Int16 column, so it holds whole numbers from -32768 to 32767. A
        ' lot size outside that range would need a wider type than the one recorded here.
        MWColArr(16).ColDataType = GetType(System.Int16).ToString
        MWColArr(16).ColVisible = True
        MWColArr(16).ColAllowDBNull = False
        MWColArr(16).ColScale = 0

        MWColArr(17).ColId = 17
        MWColArr(17).ColName = "ProductType"
        MWColArr(17).ColDesc = "Prod. Type"
        MWColArr(17).ColType = eMWColType.CHARACTER
        MWColArr(17).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(17).ColWidth = 60
        MWColArr(17).ColCurrIdx = 17
        MWColArr(17).ColDataSize = 4
        MWColArr(17).ColDataType = GetType(System.String).ToString
        MWColArr(17).ColVisible = True
        MWColArr(17).ColAllowDBNull = False
        MWColArr(17).ColScale = 0

        MWColArr(18).ColId = 18
        ' Maturity is one of three entries whose ColDesc equals its ColName exactly; the other two
        ' are PQF and Multiplier.
        MWColArr(18).ColName = "Maturity"
        MWColArr(18).ColDesc = "Maturity"
        MWColArr(18).ColType = eMWColType.CHARACTER
        MWColArr(18).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(18).ColWidth = 75
        MWColArr(18).ColCurrIdx = 18
        MWColArr(18).ColDataSize = 0
        ' Maturity is the only DateTime column and the only CHARACTER column with a ColDataSize of
        ' 0. Code that treats every CHARACTER column as sized text would get a size of 0 here.
        MWColArr(18).ColDataType = GetType(System.DateTime).ToString
        MWColArr(18).ColVisible = True
        MWColArr(18).ColAllowDBNull = False
        MWColArr(18).ColScale = 0

        MWColArr(19).ColId = 19
        MWColArr(19).ColName = "UnderlyingCode"
        MWColArr(19).ColDesc = "Underlying Code"
        MWColArr(19).ColType = eMWColType.CHARACTER
        MWColArr(19).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(19).ColWidth = 200
        MWColArr(19).ColCurrIdx = 19
        MWColArr(19).ColDataSize = 20
        MWColArr(19).ColDataType = GetType(System.String).ToString
        MWColArr(19).ColVisible = True
        MWColArr(19).ColAllowDBNull = False
        MWColArr(19).ColScale = 0

        MWColArr(20).ColId = 20
        MWColArr(20).ColName = "UnderlyingValue"
        MWColArr(20).ColDesc = "Underlying Value"
        MWColArr(20).ColType = eMWColType.NUMERIC
        MWColArr(20).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(20).ColWidth = 100
        MWColArr(20).ColCurrIdx = 20
        MWColArr(20).ColDataSize = 0
        MWColArr(20).ColDataType = GetType(System.Decimal).ToString
        MWColArr(20).ColVisible = True
        MWColArr(20).ColAllowDBNull = True
        MWColArr(20).ColScale = 2

        MWColArr(21).ColId = 21
        MWColArr(21).ColName = "ContractName"
        MWColArr(21).ColDesc = "Contract Name"
        MWColArr(21).ColType = eMWColType.CHARACTER
        MWColArr(21).ColSubType = eMWColSubType.STATIC_VAL
        ' ContractName has both the widest ColWidth, 500, and the largest ColDataSize, 100.
        MWColArr(21).ColWidth = 500
        MWColArr(21).ColCurrIdx = 21
        MWColArr(21).ColDataSize = 100
        MWColArr(21).ColDataType = GetType(System.String).ToString
        MWColArr(21).ColVisible = True
        MWColArr(21).ColAllowDBNull = False
        MWColArr(21).ColScale = 0

        MWColArr(22).ColId = 22
        ' Indexes 22 to 24 hold the three open-interest columns, all Int32 and all nullable.
        ' PrevOpenInt is STATIC_VAL, while OpenInt and ChangeInOpenInt are DYNAMIC_VAL.
        MWColArr(22).ColName = "PrevOpenInt"
        MWColArr(22).ColDesc = "Prev. Open Int."
        MWColArr(22).ColType = eMWColType.NUMERIC
        MWColArr(22).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(22).ColWidth = 90
        MWColArr(22).ColCurrIdx = 22
        MWColArr(22).ColDataSize = 0
        MWColArr(22).ColDataType = GetType(System.Int32).ToString
        MWColArr(22).ColVisible = True
        MWColArr(22).ColAllowDBNull = True
        MWColArr(22).ColScale = 0

        MWColArr(23).ColId = 23
        MWColArr(23).ColName = "OpenInt"
        MWColArr(23).ColDesc = "Open Int."
        MWColArr(23).ColType = eMWColType.NUMERIC
        MWColArr(23).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(23).ColWidth = 75
        MWColArr(23).ColCurrIdx = 23
        MWColArr(23).ColDataSize = 0
        MWColArr(23).ColDataType = GetType(System.Int32).ToString
        MWColArr(23).ColVisible = True
        MWColArr(23).ColAllowDBNull = True
        MWColArr(23).ColScale = 0

        MWColArr(24).ColId = 24
        MWColArr(24).ColName = "ChangeInOpenInt"
        MWColArr(24).ColDesc = "Change in Open Int."
        MWColArr(24).ColType = eMWColType.NUMERIC
        MWColArr(24).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(24).ColWidth = 90
        MWColArr(24).ColCurrIdx = 24
        MWColArr(24).ColDataSize = 0
        MWColArr(24).ColDataType = GetType(System.Int32).ToString
        MWColArr(24).ColVisible = True
        MWColArr(24).ColAllowDBNull = True
        MWColArr(24).ColScale = 0

        MWColArr(25).ColId = 25
        MWColArr(25).ColName = "PQF"
        MWColArr(25).ColDesc = "PQF"
        MWColArr(25).ColType = eMWColType.CHARACTER
        MWColArr(25).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(25).ColWidth = 75
        MWColArr(25).ColCurrIdx = 25
        MWColArr(25).ColDataSize = 10
        MWColArr(25).ColDataType = GetType(System.String).ToString
        MWColArr(25).ColVisible = True
        MWColArr(25).ColAllowDBNull = False
        MWColArr(25).ColScale = 0

        MWColArr(26).ColId = 26
        ' TradingUnit is a CHARACTER String column with a size of 15, the same size the spread and
        ' quantity columns record.
        MWColArr(26).ColName = "TradingUnit"
        MWColArr(26).ColDesc = "Trading Unit"
        MWColArr(26).ColType = eMWColType.CHARACTER
        MWColArr(26).ColSubType = eMWColSubType.STATIC_VAL
        MWColArr(26).ColWidth = 90
        MWColArr(26).ColCurrIdx = 26
        MWColArr(26).ColDataSize = 15
        MWColArr(26).ColDataType = GetType(System.String).ToString
        MWColArr(26).ColVisible = True
        MWColArr(26).ColAllowDBNull = False
        MWColArr(26).ColScale = 0

        MWColArr(27).ColId = 27
        MWColArr(27).ColName = "Multiplier"
        MWColArr(27).ColDesc = "Multiplier"
        MWColArr(27).ColType = eMWColType.NUMERIC
        MWColArr(27).ColSubType = eMWColSubType.STATIC_VAL
        ' Multiplier and ValTraded are the only two Decimal columns marked not nullable.
        ' Multiplier is also the only STATIC_VAL column with scale 4 besides ClosePrice.
        MWColArr(27).ColWidth = 120
        MWColArr(27).ColCurrIdx = 27
        MWColArr(27).ColDataSize = 0
        MWColArr(27).ColDataType = GetType(System.Decimal).ToString
        MWColArr(27).ColVisible = True
        MWColArr(27).ColAllowDBNull = False
        MWColArr(27).ColScale = 4

        MWColArr(28).ColId = 28
        MWColArr(28).ColName = "VolTraded"
        MWColArr(28).ColDesc = "Vol. Traded"
        MWColArr(28).ColType = eMWColType.NUMERIC
        MWColArr(28).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(28).ColWidth = 90
        MWColArr(28).ColCurrIdx = 28
        MWColArr(28).ColDataSize = 0
        ' VolTraded is Int32, so its values are bounded by 2147483647. The next entry, ValTraded,
        ' is Decimal with scale 2 instead.
        MWColArr(28).ColDataType = GetType(System.Int32).ToString
        MWColArr(28).ColVisible = True
        ' VolTraded and ValTraded are the only DYNAMIC_VAL columns marked not nullable. Every
        ' other dynamic column allows DBNull.
        MWColArr(28).ColAllowDBNull = False
        MWColArr(28).ColScale = 0

        MWColArr(29).ColId = 29
        MWColArr(29).ColName = "ValTraded"
        MWColArr(29).ColDesc = "Val. Traded"
        MWColArr(29).ColType = eMWColType.NUMERIC
        MWColArr(29).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(29).ColWidth = 100
        MWColArr(29).ColCurrIdx = 29
        MWColArr(29).ColDataSize = 0
        MWColArr(29).ColDataType = GetType(System.Decimal).ToString
        MWColArr(29).ColVisible = True
        MWColArr(29).ColAllowDBNull = False
        MWColArr(29).ColScale = 2

        ' Entry 30 is the last one this method sets. Any slot of MWColArr beyond index 30 is left
        ' as it was.
        MWColArr(30).ColId = 30
        ' AvgTrdPrice is a price column, yet it is placed last at index 30 rather than beside the
        ' other prices at 5, 8, 10, 11, 13 and 14. The initial order therefore shows it after the
        ' traded volume and value columns.
        MWColArr(30).ColName = "AvgTrdPrice"
        MWColArr(30).ColDesc = "Avg. Trade Price"
        MWColArr(30).ColType = eMWColType.NUMERIC
        MWColArr(30).ColSubType = eMWColSubType.DYNAMIC_VAL
        MWColArr(30).ColWidth = 100
        ' Across the 31 entries, 15 are DYNAMIC_VAL and 16 STATIC_VAL, and 22 are NUMERIC against
        ' 9 CHARACTER. By ColDataType there are 12 String, 12 Decimal, 5 Int32, 1 Int16 and 1
        ' DateTime column.
        MWColArr(30).ColCurrIdx = 30
        MWColArr(30).ColDataSize = 0
        MWColArr(30).ColDataType = GetType(System.Decimal).ToString
        MWColArr(30).ColVisible = True
        MWColArr(30).ColAllowDBNull = True
        MWColArr(30).ColScale = 4

    End Function

End Module
