' Saves market watch layouts to an XML file named by FileNameStr and loads them back, and declares
' MWDCClass, a holder of string fields that all start empty. The layouts live in MWDet, a list of
' MWClass entries that both methods share. WriteSettings writes a MarketWatch root element with
' one child per entry, named MW plus the entry's index, and each child holds one element per
' field. ReadSettings empties MWDet and rebuilds it from that layout. It starts a new entry at
' each element whose name begins with MW and copies matching child elements into the newest entry.
' Because reading matches tags by name, any field added to one method must be added to the other,
' or it will not survive a save and load.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports CommonFunctions

Partial Module Utility
#Region "Market Watch Array"
    Partial Public Class MarketWatchSettings
        ''' <summary>
        ''' Replaces the contents of MWDet with the entries stored in FileNameStr. If the file does
        ''' not exist, nothing happens and MWDet keeps whatever it held. The function sets no return
        ''' value, so it returns Nothing.
        ''' </summary>
        Public Function ReadSettings()
            Dim Reader As Xml.XmlReader
            Dim ObjSELDAREXSettings As MWClass
            Dim ReaderSettings As New Xml.XmlReaderSettings
            ' With comments ignored, comment nodes never reach the loop, so a comment cannot be
            ' mistaken for a field or entry element.
            ReaderSettings.IgnoreComments = True
            If System.IO.File.Exists(FileNameStr) Then
                ' XmlReader.Create runs before the Try block. If opening the file throws, MWDet
                ' has not been cleared yet and is left unchanged.
                Reader = Xml.XmlReader.Create(FileNameStr, ReaderSettings)
                Try
                ' MWDet is cleared only after the reader is open, so a successful load never adds
                ' to entries that were there before.
                MWDet.Clear()
                While Reader.Read()
                    ' Closing tags must be skipped. A closing tag such as the end of Name has
                    ' LocalName "Name", would fall into the Select below, and ReadElementString
                    ' would then be called on an end tag.
                    If Reader.NodeType = Xml.XmlNodeType.EndElement Then Continue While
                    ' Only the prefix is checked, so MW0, MW1 and MW12 each start a new entry. The
                    ' root element MarketWatch begins with "Ma", not "MW", so it does not create
                    ' one. Entries are added in file order, which keeps their order from
                    ' WriteSettings.
                    If Reader.NodeType = Xml.XmlNodeType.Element And Left(Reader.LocalName, 2) = "MW" Then
                        ObjSELDAREXSettings = New MWClass
                        ' The entry is added to MWDet before any of its fields are read. Later
                        ' assignments fill in the object that is already in the list, so an entry
                        ' whose fields are all missing still appears, with default values.
                        MWDet.Add(ObjSELDAREXSettings)
                    End If

                    ' The local variable starts as Nothing. The root element and anything else
                    ' before the first MW element are therefore skipped, not assigned to a missing
                    ' object.
                    If ObjSELDAREXSettings Is Nothing Then Continue While
                    ' Each case reads the text of the current element into the newest entry.
                    ' ReadElementString leaves the reader on the node after the closing tag, and
                    ' the loop's next Read moves past that node. In the indented output of
                    ' WriteSettings, that node is the whitespace between sibling elements. Tag
                    ' names with no case here, including the MW element itself, fall through
                    ' without any effect.
                    Select Case Reader.LocalName
                        Case "Name"
                            ' The element's text is assigned as a string to the MWClass member of
                            ' the same name. Every case below follows this same pattern.
                            ObjSELDAREXSettings.Name = Reader.ReadElementString
                        Case "FROZENCOLS"
                            ObjSELDAREXSettings.FROZENCOLS = Reader.ReadElementString
                        Case "ZOOMLEVEL"
                            ObjSELDAREXSettings.ZOOMLEVEL = Reader.ReadElementString
                        Case "HEAD_ROW_FG_BG"
                            ObjSELDAREXSettings.HEAD_ROW_FG_BG = Reader.ReadElementString
                        Case "NOR_ROW_FG_BG_ODD"
                            ObjSELDAREXSettings.NOR_ROW_FG_BG_ODD = Reader.ReadElementString
                        Case "NOR_ROW_FG_BG_EVEN"
                            ObjSELDAREXSettings.NOR_ROW_FG_BG_EVEN = Reader.ReadElementString
                        Case "SEL_ROW_FG_BG"
                            ObjSELDAREXSettings.SEL_ROW_FG_BG = Reader.ReadElementString
                        Case "FONT"
                            ObjSELDAREXSettings.FONT = Reader.ReadElementString
                        Case "IS_DEFAULT"
                            ObjSELDAREXSettings.IS_DEFAULT = Reader.ReadElementString
                        Case "BLANK_LINE_PRODUCT"
                            ObjSELDAREXSettings.BLANK_LINE_PRODUCT = Reader.ReadElementString
                        Case "SEL_SERIES"
                            ObjSELDAREXSettings.SEL_SERIES = Reader.ReadElementString
                        Case "SEL_COLUMNS"
                            ObjSELDAREXSettings.SEL_COLUMNS = Reader.ReadElementString
                        Case "ContractType"
                            ObjSELDAREXSettings.ContractType = Reader.ReadElementString
                        Case "ContractCode"
                            ObjSELDAREXSettings.ContractCode = Reader.ReadElementString
                        Case "ContractId"
                            ObjSELDAREXSettings.ContractId = Reader.ReadElementString
                        Case "ProductCode"
                            ObjSELDAREXSettings.ProductCode = Reader.ReadElementString
                        Case "BuySpread"
                            ObjSELDAREXSettings.BuySpread = Reader.ReadElementString
                        Case "BuyPrice"
                            ObjSELDAREXSettings.BuyPrice = Reader.ReadElementString
                        Case "BuyQty"
                            ObjSELDAREXSettings.BuyQty = Reader.ReadElementString
                        Case "SellSpread"
                            ObjSELDAREXSettings.SellSpread = Reader.ReadElementString
                        Case "SellPrice"
                            ObjSELDAREXSettings.SellPrice = Reader.ReadElementString
                        Case "SellQty"
                            ObjSELDAREXSettings.SellQty = Reader.ReadElementString
                        Case "LastTrdPrice"
                            ObjSELDAREXSettings.LastTrdPrice = Reader.ReadElementString
                        Case "ClosePrice"
                            ObjSELDAREXSettings.ClosePrice = Reader.ReadElementString
                        Case "DeviationPerc"
                            ObjSELDAREXSettings.DeviationPerc = Reader.ReadElementString
                        Case "HighPrice"
                            ObjSELDAREXSettings.HighPrice = Reader.ReadElementString
                        Case "LowPrice"
                            ObjSELDAREXSettings.LowPrice = Reader.ReadElementString
                        Case "CostOfCarry"
                            ObjSELDAREXSettings.CostOfCarry = Reader.ReadElementString
                        Case "MarketLot"
                            ObjSELDAREXSettings.MarketLot = Reader.ReadElementString
                        Case "ProductType"
                            ObjSELDAREXSettings.ProductType = Reader.ReadElementString
                        Case "Maturity"
                            ObjSELDAREXSettings.Maturity = Reader.ReadElementString
                        Case "UnderlyingCode"
                            ObjSELDAREXSettings.UnderlyingCode = Reader.ReadElementString
                        Case "UnderlyingValue"
                            ObjSELDAREXSettings.UnderlyingValue = Reader.ReadElementString
                        Case "ContractName"
                            ObjSELDAREXSettings.ContractName = Reader.ReadElementString
                        Case "PrevOpenInt"
                            ObjSELDAREXSettings.PrevOpenInt = Reader.ReadElementString
                        Case "OpenInt"
                            ObjSELDAREXSettings.OpenInt = Reader.ReadElementString
                        Case "ChangeInOpenInt"
                            ObjSELDAREXSettings.ChangeInOpenInt = Reader.ReadElementString
                        Case "PQF"
                            ObjSELDAREXSettings.PQF = Reader.ReadElementString
                        Case "TradingUnit"
                            ObjSELDAREXSettings.TradingUnit = Reader.ReadElementString
                        Case "Multiplier"
                            ObjSELDAREXSettings.Multiplier = Reader.ReadElementString
                        Case "VolTraded"
                            ObjSELDAREXSettings.VolTraded = Reader.ReadElementString
                        Case "ValTraded"
                            ObjSELDAREXSettings.ValTraded = Reader.ReadElementString
                        Case "AvgTrdPrice"
                            ObjSELDAREXSettings.AvgTrdPrice = Reader.ReadElementString
                        Case "SortStr1"
                            ObjSELDAREXSettings.SortStr1 = Reader.ReadElementString
                        Case "SortStr2"
                            ObjSELDAREXSettings.SortStr2 = Reader.ReadElementString
                        Case "SortStr3"
                            ObjSELDAREXSettings.SortStr3 = Reader.ReadElementString
                        Case "SortStr4"
                            ObjSELDAREXSettings.SortStr4 = Reader.ReadElementString
                    End Select
                End While

                Finally
                    ' The reader is closed whether the loop ends normally or an exception escapes.
                    ' An exception still reaches the caller, and MWDet keeps the entries built up
                    ' to that point.
                    Reader.Close()
                End Try

            End If
        End Function

        ''' <summary>
        ''' Writes every entry in MWDet to FileNameStr, replacing the previous contents of that
        ''' file. Entry i becomes element MW followed by i. For example, a list of three entries
        ''' produces MW0, MW1 and MW2 under the MarketWatch root.
        ''' </summary>
        Public Function WriteSettings()
            Dim ReaderSettings As New Xml.XmlWriterSettings
            ' Indentation puts whitespace between sibling elements. ReadSettings steps over that
            ' whitespace after each ReadElementString call.
            ReaderSettings.Indent = True
            ReaderSettings.NewLineOnAttributes = True
            ' XmlWriter.Create opens the file for writing and truncates it, so the old settings
            ' are gone as soon as this line runs.
            Dim Writer As Xml.XmlWriter = Xml.XmlWriter.Create(FileNameStr, ReaderSettings)
            ' The root name does not begin with "MW", so ReadSettings does not treat it as an
            ' entry when loading.
            Writer.WriteStartElement("MarketWatch")
            Dim I As Integer
            Dim ObjMWClass As MWClass
            ' An empty MWDet still produces a file with an empty MarketWatch root. Loading that
            ' file leaves MWDet empty.
            For I = 0 To MWDet.Count - 1
                ObjMWClass = MWDet(I)
                ' The index only keeps the element names distinct. ReadSettings looks only at the
                ' "MW" prefix, so renumbering entries changes nothing on load.
                Writer.WriteStartElement("MW" & (I).ToString)
                ' Each field is written as a start tag, its value and an end tag, in a fixed
                ' order. ReadSettings matches by tag name, not by position, so reordering these
                ' blocks does not affect loading, but renaming a tag does.
                Writer.WriteStartElement("Name")
                Writer.WriteValue(ObjMWClass.Name)
                Writer.WriteEndElement()
                Writer.WriteStartElement("FROZENCOLS")
                Writer.WriteValue(ObjMWClass.FROZENCOLS)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ZOOMLEVEL")
                Writer.WriteValue(ObjMWClass.ZOOMLEVEL)
                Writer.WriteEndElement()
                Writer.WriteStartElement("HEAD_ROW_FG_BG")
                Writer.WriteValue(ObjMWClass.HEAD_ROW_FG_BG)
                Writer.WriteEndElement()
                Writer.WriteStartElement("NOR_ROW_FG_BG_ODD")
                Writer.WriteValue(ObjMWClass.NOR_ROW_FG_BG_ODD)
                Writer.WriteEndElement()
                Writer.WriteStartElement("NOR_ROW_FG_BG_EVEN")
                Writer.WriteValue(ObjMWClass.NOR_ROW_FG_BG_EVEN)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SEL_ROW_FG_BG")
                Writer.WriteValue(ObjMWClass.SEL_ROW_FG_BG)
                Writer.WriteEndElement()
                Writer.WriteStartElement("FONT")
                Writer.WriteValue(ObjMWClass.FONT)
                Writer.WriteEndElement()
                Writer.WriteStartElement("IS_DEFAULT")
                Writer.WriteValue(ObjMWClass.IS_DEFAULT)
                Writer.WriteEndElement()
                Writer.WriteStartElement("BLANK_LINE_PRODUCT")
                Writer.WriteValue(ObjMWClass.BLANK_LINE_PRODUCT)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SEL_SERIES")
                Writer.WriteValue(ObjMWClass.SEL_SERIES)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SEL_COLUMNS")
                Writer.WriteValue(ObjMWClass.SEL_COLUMNS)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ContractType")
                Writer.WriteValue(ObjMWClass.ContractType)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ContractCode")
                Writer.WriteValue(ObjMWClass.ContractCode)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ContractId")
                Writer.WriteValue(ObjMWClass.ContractId)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ProductCode")
                Writer.WriteValue(ObjMWClass.ProductCode)
                Writer.WriteEndElement()
                Writer.WriteStartElement("BuySpread")
                Writer.WriteValue(ObjMWClass.BuySpread)
                Writer.WriteEndElement()
                Writer.WriteStartElement("BuyPrice")
                Writer.WriteValue(ObjMWClass.BuyPrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("BuyQty")
                Writer.WriteValue(ObjMWClass.BuyQty)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SellSpread")
                Writer.WriteValue(ObjMWClass.SellSpread)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SellPrice")
                Writer.WriteValue(ObjMWClass.SellPrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SellQty")
                Writer.WriteValue(ObjMWClass.SellQty)
                Writer.WriteEndElement()
                Writer.WriteStartElement("LastTrdPrice")
                Writer.WriteValue(ObjMWClass.LastTrdPrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ClosePrice")
                Writer.WriteValue(ObjMWClass.ClosePrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("DeviationPerc")
                Writer.WriteValue(ObjMWClass.DeviationPerc)
                Writer.WriteEndElement()
                Writer.WriteStartElement("HighPrice")
                Writer.WriteValue(ObjMWClass.HighPrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("LowPrice")
                Writer.WriteValue(ObjMWClass.LowPrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("CostOfCarry")
                Writer.WriteValue(ObjMWClass.CostOfCarry)
                Writer.WriteEndElement()
                Writer.WriteStartElement("MarketLot")
                Writer.WriteValue(ObjMWClass.MarketLot)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ProductType")
                Writer.WriteValue(ObjMWClass.ProductType)
                Writer.WriteEndElement()
                Writer.WriteStartElement("Maturity")
                Writer.WriteValue(ObjMWClass.Maturity)
                Writer.WriteEndElement()
                Writer.WriteStartElement("UnderlyingCode")
                Writer.WriteValue(ObjMWClass.UnderlyingCode)
                Writer.WriteEndElement()
                Writer.WriteStartElement("UnderlyingValue")
                Writer.WriteValue(ObjMWClass.UnderlyingValue)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ContractName")
                Writer.WriteValue(ObjMWClass.ContractName)
                Writer.WriteEndElement()
                Writer.WriteStartElement("PrevOpenInt")
                Writer.WriteValue(ObjMWClass.PrevOpenInt)
                Writer.WriteEndElement()
                Writer.WriteStartElement("OpenInt")
                Writer.WriteValue(ObjMWClass.OpenInt)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ChangeInOpenInt")
                Writer.WriteValue(ObjMWClass.ChangeInOpenInt)
                Writer.WriteEndElement()
                Writer.WriteStartElement("PQF")
                Writer.WriteValue(ObjMWClass.PQF)
                Writer.WriteEndElement()
                Writer.WriteStartElement("TradingUnit")
                Writer.WriteValue(ObjMWClass.TradingUnit)
                Writer.WriteEndElement()
                Writer.WriteStartElement("Multiplier")
                Writer.WriteValue(ObjMWClass.Multiplier)
                Writer.WriteEndElement()
                Writer.WriteStartElement("VolTraded")
                Writer.WriteValue(ObjMWClass.VolTraded)
                Writer.WriteEndElement()
                Writer.WriteStartElement("ValTraded")
                Writer.WriteValue(ObjMWClass.ValTraded)
                Writer.WriteEndElement()
                Writer.WriteStartElement("AvgTrdPrice")
                Writer.WriteValue(ObjMWClass.AvgTrdPrice)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SortStr1")
                Writer.WriteValue(ObjMWClass.SortStr1)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SortStr2")
                Writer.WriteValue(ObjMWClass.SortStr2)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SortStr3")
                Writer.WriteValue(ObjMWClass.SortStr3)
                Writer.WriteEndElement()
                Writer.WriteStartElement("SortStr4")
                Writer.WriteValue(ObjMWClass.SortStr4)
                Writer.WriteEndElement()
                ' This closes the MWn element opened at the start of the iteration. Without it,
                ' the next entry would be nested inside this one, and its fields would still load
                ' into the correct entry only because the reader ignores nesting.
                Writer.WriteEndElement()
            Next
            ' This closes the MarketWatch root, so the document ends with a balanced root element.
            Writer.WriteEndElement()
            ' Flush and then Close push any buffered output to the file and release it, so
            ' ReadSettings can open the file afterwards.
            Writer.Flush()
            Writer.Close()
            Writer = Nothing
        End Function

    End Class
    Public Partial Class MWDCClass
        ''' <summary>
        ''' A plain holder of string fields, grouped by kind. FContractId, FContractCode and
        ''' AlertSetFlag have no matching tag in ReadSettings or WriteSettings above, so they would
        ''' not be saved or loaded by that code.
        ''' </summary>
        Public Name, FROZENCOLS, ZOOMLEVEL, HEAD_ROW_FG_BG, NOR_ROW_FG_BG_ODD, NOR_ROW_FG_BG_EVEN, SEL_ROW_FG_BG, FONT, IS_DEFAULT, BLANK_LINE_PRODUCT, SEL_SERIES, SEL_COLUMNS As String
        Public ContractId, ContractCode, FContractId, FContractCode, ContractName As String
        Public ProductCode, BuyPrice, BuyQty, SellPrice, SellQty As String
        Public LastTrdPrice, HighPrice, LowPrice As String
        Public VolTraded, ValTraded, AvgTrdPrice As String
        Public MarketLot, PQF, TradingUnit, Multiplier As String
        Public SortStr1, SortStr2, SortStr3, SortStr4 As String
        Public AlertSetFlag As String
        ''' <summary>
        ''' Sets every one of the 37 fields to an empty string. Code that reads a new instance gets
        ''' "" instead of Nothing and can concatenate or compare the fields without a null check.
        ''' </summary>
        Sub New()
            Me.Name = ""
            Me.FROZENCOLS = ""
            Me.ZOOMLEVEL = ""
            Me.HEAD_ROW_FG_BG = ""
            Me.NOR_ROW_FG_BG_ODD = ""
            Me.NOR_ROW_FG_BG_EVEN = ""
            Me.SEL_ROW_FG_BG = ""
            Me.FONT = ""
            Me.IS_DEFAULT = ""
            Me.BLANK_LINE_PRODUCT = ""
            Me.SEL_SERIES = ""
            Me.SEL_COLUMNS = ""
            Me.ContractId = ""
            Me.ContractCode = ""
            Me.FContractId = ""
            Me.FContractCode = ""
            Me.ContractName = ""
            Me.ProductCode = ""
            Me.BuyPrice = ""
            Me.BuyQty = ""
            Me.SellPrice = ""
            Me.SellQty = ""
            Me.LastTrdPrice = ""
            Me.HighPrice = ""
            Me.LowPrice = ""
            Me.VolTraded = ""
            Me.ValTraded = ""
            Me.AvgTrdPrice = ""
            Me.MarketLot = ""
            Me.PQF = ""
            Me.TradingUnit = ""
            Me.Multiplier = ""
            Me.SortStr1 = ""
            Me.SortStr2 = ""
            Me.SortStr3 = ""
            Me.SortStr4 = ""
            Me.AlertSetFlag = ""
        End Sub
    End Class

#End Region
End Module
