' Keeps named settings records (display options such as frozen columns, zoom and row colours, plus
' contract and price fields) as MWDCClass objects stored in an XML file under the application
' path. MarketWatchDCSettings holds the records in the MWDCDet list, and each lookup, delete and
' replace first calls ReadSettings so the list matches the file before it is searched or changed.
' Changes are then saved through WriteSettings. SetVal lets callers fill a record from key/value
' pairs whose keys mostly match the XML element names the reader looks for. Records are identified
' by their Name value.
Imports System.IO
Imports System.IO.Compression
Imports System
Imports FarPoint.Win.Spread
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing.Printing
Imports System.Xml
Imports System.Xml.Serialization
Partial Module Utility


    Partial Public Class MWDCClass

        ''' <summary>
        ''' Copies Val into the property whose name matches KeyStr. A key that matches no case
        ''' leaves the record unchanged and raises no error. No return value is set, so callers get
        ''' Nothing back.
        ''' </summary>
        Public Function SetVal(ByVal KeyStr As String, ByVal Val As String)
            Select Case KeyStr
                Case "Name"
                    Name = Val
                Case "FROZENCOLS"
                    FROZENCOLS = Val
                Case "ZOOMLEVEL"
                    ZOOMLEVEL = Val
                Case "HEAD_ROW_FG_BG"
                    HEAD_ROW_FG_BG = Val
                Case "NOR_ROW_FG_BG_ODD"
                    NOR_ROW_FG_BG_ODD = Val
                Case "NOR_ROW_FG_BG_EVEN"
                    NOR_ROW_FG_BG_EVEN = Val
                Case "SEL_ROW_FG_BG"
                    SEL_ROW_FG_BG = Val
                ' The key for this property is "Font" here, while ReadSettings matches the XML
                ' element name "FONT".
                Case "Font"
                    FONT = Val
                Case "IS_DEFAULT"
                    IS_DEFAULT = Val
                Case "BLANK_LINE_PRODUCT"
                    BLANK_LINE_PRODUCT = Val
                Case "SEL_SERIES"
                    SEL_SERIES = Val
                Case "SEL_COLUMNS"
                    SEL_COLUMNS = Val

                Case "ContractId"
                    ContractId = Val
                Case "ContractCode"
                    ContractCode = Val
                Case "FContractId"
                    FContractId = Val
                Case "FContractCode"
                    FContractCode = Val
                Case "ContractName"
                    ContractName = Val
                Case "ProductCode"
                    ProductCode = Val
                Case "BuyPrice"
                    BuyPrice = Val
                Case "BuyQty"
                    BuyQty = Val
                Case "SellPrice"
                    SellPrice = Val
                Case "SellQty"
                    SellQty = Val

                Case "LastTrdPrice"
                    LastTrdPrice = Val
                Case "HighPrice"
                    HighPrice = Val
                Case "LowPrice"
                    LowPrice = Val
                Case "VolTraded"
                    VolTraded = Val
                Case "ValTraded"
                    ValTraded = Val
                Case "AvgTrdPrice"
                    AvgTrdPrice = Val
                Case "MarketLot"
                    MarketLot = Val
                Case "PQF"
                    PQF = Val
                Case "TradingUnit"
                    TradingUnit = Val
                Case "Multiplier"
                    Multiplier = Val

                Case "SortStr1"
                    SortStr1 = Val
                Case "SortStr2"
                    SortStr2 = Val
                Case "SortStr3"
                    SortStr3 = Val
                Case "SortStr4"
                    SortStr4 = Val


            End Select
        End Function
    End Class
    Partial Public Class MarketWatchDCSettings
        ''' <summary>
        ''' Built once, when the instance is created, from Init.PathStr, so a later change to that
        ''' path does not change which file this instance reads and writes.
        ''' </summary>
        Dim FileNameStr As String = Init.PathStr & "\MWDCConfig.xml"
        ''' <summary>
        ''' Holds MWDCClass objects only. ReadSettings clears and refills it whenever the file
        ''' exists, so any entry added in memory but not yet written is lost on the next read.
        ''' </summary>
        Public MWDCDet As New ArrayList
        ''' <summary>
        ''' Reloads from the file, then scans the whole list without stopping early, so when two
        ''' records share a name the last one wins. With no match the function returns Nothing.
        ''' </summary>
        Public Function GetElementByName(ByVal tmpName As String) As MWDCClass
            ReadSettings()
            For i As Integer = 0 To MWDCDet.Count - 1
                If CType(MWDCDet.Item(i), MWDCClass).Name = tmpName Then
                    GetElementByName = MWDCDet.Item(i)
                End If
            Next
        End Function
        ''' <summary>
        ''' Runs the same scan as GetElementByName but on the IS_DEFAULT flag. Only the exact value
        ''' "Y" counts, the last flagged record wins if several are flagged, and Nothing comes back
        ''' when none is.
        ''' </summary>
        Public Function GetDefElement() As MWDCClass
            ReadSettings()
            For i As Integer = 0 To MWDCDet.Count - 1
                If CType(MWDCDet.Item(i), MWDCClass).IS_DEFAULT = "Y" Then
                    GetDefElement = MWDCDet.Item(i)
                End If
            Next
        End Function
        ''' <summary>
        ''' Appends the record and saves the whole list. When no file exists yet, the list is not
        ''' reloaded, so the new record joins whatever is already in memory. Names are not checked,
        ''' so adding a name that is already present stores two records with that name.
        ''' </summary>
        Public Function AddElement(ByVal tmpMW As MWDCClass)
            If System.IO.File.Exists(FileNameStr) = True Then
                ReadSettings()
            End If
            MWDCDet.Add(tmpMW)
            Call WriteSettings()
        End Function
        ''' <summary>
        ''' Replaces the stored record that has the same Name by deleting it and then adding the new
        ''' one. The record moves to the end of the list, and the file is written twice, once by
        ''' each call. If no record has that name, the record is simply added.
        ''' </summary>
        Public Function SetElement(ByVal tmpMW As MWDCClass)
            DeleElement(tmpMW)
            AddElement(tmpMW)
        End Function
        ''' <summary>
        ''' Removes only the first record whose Name equals tmpmw.Name. Records are matched by name,
        ''' not by object, so tmpmw need not be the instance held in the list.
        ''' </summary>
        Public Function DeleElement(ByVal tmpmw As MWDCClass)
            Dim tmpIndex As Integer = -1
            ReadSettings()
            For i As Integer = 0 To MWDCDet.Count - 1

                If CType(MWDCDet.Item(i), MWDCClass).Name = tmpmw.Name Then
                    tmpIndex = i
                    Exit For
                End If

            Next
            ' tmpIndex stays -1 when nothing matched, and in that case the list is left as it was
            ' read.
            If tmpIndex <> -1 Then
                MWDCDet.RemoveAt(tmpIndex)
            End If
            ' The file is rewritten even when nothing was removed.
            WriteSettings()
        End Function
        ''' <summary>
        ''' Rebuilds MWDCDet from the XML file with a forward-only reader. An element whose local
        ''' name begins with "MW" starts a new record, which is added to the list at once and then
        ''' filled as later elements arrive. Elements named after a field are read as text into the
        ''' current record.
        ''' </summary>
        Public Function ReadSettings()
            Dim tmpNewMW As MWDCClass
            Dim reader As XmlReader
            Dim settings As New XmlReaderSettings
            settings.IgnoreComments = True
            ' If the file is missing, nothing happens and MWDCDet keeps its previous contents
            ' instead of being emptied.
            If System.IO.File.Exists(FileNameStr) = True Then
                reader = XmlReader.Create(FileNameStr, settings)
                Try
                ' The list is cleared only after the file has opened. If parsing throws later, the
                ' exception leaves the function with the list holding only the records read so
                ' far.
                MWDCDet.Clear()
                While reader.Read
                    ' End tags carry no data, so they are skipped before the record and field
                    ' checks.
                    If reader.NodeType = XmlNodeType.EndElement Then
                        Continue While
                    End If
                    ' Example: an MW1 element containing Name "Default" and IS_DEFAULT "Y" on
                    ' their own lines yields one record with those two values, and GetDefElement
                    ' would then return it. Both sides of And are always evaluated.
                    If reader.NodeType = XmlNodeType.Element And Left(reader.LocalName, 2) = "MW" Then
                        tmpNewMW = New MWDCClass
                        MWDCDet.Add(tmpNewMW)
                    End If
                    ' Field elements that come before the first MW element have no record to go
                    ' into and are ignored.
                    If Not tmpNewMW Is Nothing Then

                        ' ReadElementString returns the element's text and moves the reader past
                        ' its end tag. Names not listed here, including the MW element itself,
                        ' fall through with no effect.
                        Select Case reader.LocalName
                            Case "Name"
                                tmpNewMW.Name = reader.ReadElementString()
                            Case "FROZENCOLS"
                                tmpNewMW.FROZENCOLS = reader.ReadElementString()
                            Case "ZOOMLEVEL"
                                tmpNewMW.ZOOMLEVEL = reader.ReadElementString()
                            Case "HEAD_ROW_FG_BG"
                                tmpNewMW.HEAD_ROW_FG_BG = reader.ReadElementString()
                            Case "NOR_ROW_FG_BG_ODD"
                                tmpNewMW.NOR_ROW_FG_BG_ODD = reader.ReadElementString()
                            Case "NOR_ROW_FG_BG_EVEN"
                                tmpNewMW.NOR_ROW_FG_BG_EVEN = reader.ReadElementString()
                            Case "SEL_ROW_FG_BG"
                                tmpNewMW.SEL_ROW_FG_BG = reader.ReadElementString()
                            Case "FONT"
                                tmpNewMW.FONT = reader.ReadElementString()
                            Case "IS_DEFAULT"
                                tmpNewMW.IS_DEFAULT = reader.ReadElementString()
                            Case "BLANK_LINE_PRODUCT"
                                tmpNewMW.BLANK_LINE_PRODUCT = reader.ReadElementString()
                            Case "SEL_SERIES"
                                tmpNewMW.SEL_SERIES = reader.ReadElementString()
                            Case "SEL_COLUMNS"
                                tmpNewMW.SEL_COLUMNS = reader.ReadElementString()
                            Case "ContractId"
                                tmpNewMW.ContractId = reader.ReadElementString()
                            Case "ContractCode"
                                tmpNewMW.ContractCode = reader.ReadElementString()
                            Case "FContractId"
                                tmpNewMW.FContractId = reader.ReadElementString()
                            Case "FContractCode"
                                tmpNewMW.FContractCode = reader.ReadElementString()
                            Case "ContractName"
                                tmpNewMW.ContractName = reader.ReadElementString()
                            Case "ProductCode"
                                tmpNewMW.ProductCode = reader.ReadElementString()
                            Case "BuyPrice"
                                tmpNewMW.BuyPrice = reader.ReadElementString()
                            Case "BuyQty"
                                tmpNewMW.BuyQty = reader.ReadElementString()
                            Case "SellPrice"
                                tmpNewMW.SellPrice = reader.ReadElementString()
                            Case "SellQty"
                                tmpNewMW.SellQty = reader.ReadElementString()
                            Case "LastTrdPrice"
                                tmpNewMW.LastTrdPrice = reader.ReadElementString()
                            Case "HighPrice"
                                tmpNewMW.HighPrice = reader.ReadElementString()
                            Case "LowPrice"
                                tmpNewMW.LowPrice = reader.ReadElementString()
                            Case "VolTraded"
                                tmpNewMW.VolTraded = reader.ReadElementString()
                            Case "ValTraded"
                                tmpNewMW.ValTraded = reader.ReadElementString()
                            Case "AvgTrdPrice"
                                tmpNewMW.AvgTrdPrice = reader.ReadElementString()
                            Case "MarketLot"
                                tmpNewMW.MarketLot = reader.ReadElementString()
                            Case "PQF"
                                tmpNewMW.PQF = reader.ReadElementString()
                            Case "TradingUnit"
                                tmpNewMW.TradingUnit = reader.ReadElementString()
                            Case "Multiplier"
                                tmpNewMW.Multiplier = reader.ReadElementString()

                            Case "SortStr1"
                                tmpNewMW.SortStr1 = reader.ReadElementString()
                            Case "SortStr2"
                                tmpNewMW.SortStr2 = reader.ReadElementString()
                            Case "SortStr3"
                                tmpNewMW.SortStr3 = reader.ReadElementString()
                            Case "SortStr4"
                                tmpNewMW.SortStr4 = reader.ReadElementString()

                        End Select
                    End If
                End While
                Finally
                    ' Runs whether parsing succeeded or threw, so the file handle is released in
                    ' both cases.
                    reader.Close()
                End Try
            End If
        End Function

    End Class
End Module
