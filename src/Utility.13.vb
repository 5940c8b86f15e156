' Keeps several lists of string-valued settings records in XML files in the PathStr folder, and
' paints the selection for a FarPoint Spread grid. Each settings class holds its records in an
' ArrayList. ReadSettings clears that list and refills it from the file, and WriteSettings
' overwrites the file from the list. The Add, Dele and Set methods re-read the file, change the
' list, then rewrite the whole file, so the file stays the single copy that all instances share.
' Entry elements are numbered by list position on every write, so their names never identify a
' record; the key fields or the nesting depth do that.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Xml
Imports FarPoint.Win.Spread
Imports System.Data.OleDb
Imports FarPoint.Excel
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.ApplicationServices
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Net.NetworkInformation

Partial Module Utility

    Partial Public Class MarketWatchDCSettings
        ''' <summary>
        ''' Serializes every record in MWDCDet to FileNameStr under a MarketWatch root, one child
        ''' element per field, in a fixed order. It returns no value and is called only for its side
        ''' effect on the file.
        ''' </summary>
        Function WriteSettings()
            Dim objWriterSettings As New XmlWriterSettings
            ' These settings only set the layout: each element goes on its own line and each
            ' attribute on its own line.
            objWriterSettings.Indent = True
            objWriterSettings.NewLineOnAttributes = True
            Dim tmpIdx As Integer
            Dim objMWDCClass As MWDCClass
            ' XmlWriter.Create replaces any existing file at this path, so the file always holds
            ' exactly the list as it is now, with nothing merged from the old contents.
            Dim objXMLWriter As XmlWriter = XmlWriter.Create(FileNameStr, objWriterSettings)
            Call objXMLWriter.WriteStartElement("MarketWatch")
            For tmpIdx = 0 To MWDCDet.Count - 1
                objMWDCClass = MWDCDet.Item(tmpIdx)
                ' The entry name carries the list index (MW0, MW1, …), so removing or reordering a
                ' record renames every later entry; a reader has to match these elements by prefix
                ' or position, not by exact name.
                Call objXMLWriter.WriteStartElement("MW" & tmpIdx.ToString)

                ' Each field becomes its own element written with WriteValue, and the order here
                ' is the order in which the fields appear inside every entry.
                Call objXMLWriter.WriteStartElement("Name")
                Call objXMLWriter.WriteValue(objMWDCClass.Name)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("FROZENCOLS")
                Call objXMLWriter.WriteValue(objMWDCClass.FROZENCOLS)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ZOOMLEVEL")
                Call objXMLWriter.WriteValue(objMWDCClass.ZOOMLEVEL)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("HEAD_ROW_FG_BG")
                Call objXMLWriter.WriteValue(objMWDCClass.HEAD_ROW_FG_BG)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("NOR_ROW_FG_BG_ODD")
                Call objXMLWriter.WriteValue(objMWDCClass.NOR_ROW_FG_BG_ODD)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("NOR_ROW_FG_BG_EVEN")
                Call objXMLWriter.WriteValue(objMWDCClass.NOR_ROW_FG_BG_EVEN)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SEL_ROW_FG_BG")
                Call objXMLWriter.WriteValue(objMWDCClass.SEL_ROW_FG_BG)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("FONT")
                Call objXMLWriter.WriteValue(objMWDCClass.FONT)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("IS_DEFAULT")
                Call objXMLWriter.WriteValue(objMWDCClass.IS_DEFAULT)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("BLANK_LINE_PRODUCT")
                Call objXMLWriter.WriteValue(objMWDCClass.BLANK_LINE_PRODUCT)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SEL_SERIES")
                Call objXMLWriter.WriteValue(objMWDCClass.SEL_SERIES)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SEL_COLUMNS")
                Call objXMLWriter.WriteValue(objMWDCClass.SEL_COLUMNS)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ContractId")
                Call objXMLWriter.WriteValue(objMWDCClass.ContractId)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ContractCode")
                Call objXMLWriter.WriteValue(objMWDCClass.ContractCode)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("FContractId")
                Call objXMLWriter.WriteValue(objMWDCClass.FContractId)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("FContractCode")
                Call objXMLWriter.WriteValue(objMWDCClass.FContractCode)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ContractName")
                Call objXMLWriter.WriteValue(objMWDCClass.ContractName)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ProductCode")
                Call objXMLWriter.WriteValue(objMWDCClass.ProductCode)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("BuyPrice")
                Call objXMLWriter.WriteValue(objMWDCClass.BuyPrice)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("BuyQty")
                Call objXMLWriter.WriteValue(objMWDCClass.BuyQty)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SellPrice")
                Call objXMLWriter.WriteValue(objMWDCClass.SellPrice)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SellQty")
                Call objXMLWriter.WriteValue(objMWDCClass.SellQty)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("LastTrdPrice")
                Call objXMLWriter.WriteValue(objMWDCClass.LastTrdPrice)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("HighPrice")
                Call objXMLWriter.WriteValue(objMWDCClass.HighPrice)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("LowPrice")
                Call objXMLWriter.WriteValue(objMWDCClass.LowPrice)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("VolTraded")
                Call objXMLWriter.WriteValue(objMWDCClass.VolTraded)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ValTraded")
                Call objXMLWriter.WriteValue(objMWDCClass.ValTraded)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("AvgTrdPrice")
                Call objXMLWriter.WriteValue(objMWDCClass.AvgTrdPrice)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("MarketLot")
                Call objXMLWriter.WriteValue(objMWDCClass.MarketLot)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("PQF")
                Call objXMLWriter.WriteValue(objMWDCClass.PQF)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("TradingUnit")
                Call objXMLWriter.WriteValue(objMWDCClass.TradingUnit)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("Multiplier")
                Call objXMLWriter.WriteValue(objMWDCClass.Multiplier)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SortStr1")
                Call objXMLWriter.WriteValue(objMWDCClass.SortStr1)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SortStr2")
                Call objXMLWriter.WriteValue(objMWDCClass.SortStr2)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SortStr3")
                Call objXMLWriter.WriteValue(objMWDCClass.SortStr3)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SortStr4")
                Call objXMLWriter.WriteValue(objMWDCClass.SortStr4)
                Call objXMLWriter.WriteEndElement()



                ' Closes the MWn entry element opened at the top of the loop.
                Call objXMLWriter.WriteEndElement()

            Next
            ' Closes the MarketWatch root; Flush and Close must follow so the buffered output
            ' actually reaches the file.
            Call objXMLWriter.WriteEndElement()

            Call objXMLWriter.Flush()
            Call objXMLWriter.Close()
            objXMLWriter = Nothing
        End Function


    End Class

    ''' <summary>
    ''' One default-setting record. Every field starts as an empty string, so an element missing
    ''' from the file leaves that field as "" rather than Nothing.
    ''' </summary>
    Public Class Def_Setting
        Public ParameterTag As String = ""
        Public Category As String = ""
        Public Parameter_Name As String = ""
        Public DefVal_ProdServer As String = ""
        Public DefVal_TestServer As String = ""
    End Class

    ''' <summary>
    ''' Stores Def_Setting records in DefSet.xml, keyed by ParameterTag, and also keeps the
    ''' Environment attribute of the root element.
    ''' </summary>
    Public Class DefaultSettings
        ''' <summary>
        ''' Built once per instance from PathStr when the object is constructed; a later change to
        ''' PathStr does not move an existing instance to a new file.
        ''' </summary>
        Dim FNameStr As String = PathStr & "\DefSet.xml"
        ''' <summary>
        ''' Filled by ReadSettings from the root's Environment attribute. WriteSettings writes
        ''' ServerType instead, so a value assigned here is not saved.
        ''' </summary>
        Public tmpEnvType As String
        ''' <summary>
        ''' Working copy of the file's records; each public method reloads it from disk before using
        ''' it.
        ''' </summary>
        Public DefDet As New ArrayList
        ''' <summary>
        ''' Reloads the file, then scans every record for a matching ParameterTag.
        ''' </summary>
        Public Function GetElementByName(ByVal tmpName As String) As Utility.Def_Setting
            ReadSettings()
            Dim I As Integer
            Dim objDefined As Utility.Def_Setting
            ' The loop has no early exit, so with duplicate tags the last match wins; for tags A,
            ' B, A the third record is returned.
            For I = 0 To DefDet.Count - 1
                If CType(DefDet(I), Utility.Def_Setting).ParameterTag = tmpName Then
                    objDefined = DefDet(I)
                End If
            Next
            ' Returns Nothing when no record matches or the list is empty.
            Return objDefined
        End Function

        ''' <summary>
        ''' Appends one record and rewrites the file.
        ''' </summary>
        Public Function AddElement(ByVal tmpMW As Utility.Def_Setting)
            ' When the file does not exist yet, reading is skipped, so whatever is already in
            ' DefDet is kept and becomes the content of the new file.
            If File.Exists(FNameStr) Then
                ReadSettings()
            End If
            ' No check is made for an existing ParameterTag, so adding the same tag twice stores
            ' two records.
            DefDet.Add(tmpMW)
            WriteSettings()
        End Function

        ''' <summary>
        ''' Removes the first record whose ParameterTag equals the argument's tag, then rewrites the
        ''' file.
        ''' </summary>
        Public Function DeleElement(ByVal tmpmw As Utility.Def_Setting)
            Dim tmpIdx As Integer
            Dim tmpIndex As Integer = -1

            ReadSettings()

            ' The loop exits on the first match, so only one of several duplicate tags is removed
            ' per call.
            For tmpIdx = 0 To DefDet.Count - 1
                If CType(DefDet(tmpIdx), Utility.Def_Setting).ParameterTag = tmpmw.ParameterTag Then
                    tmpIndex = tmpIdx
                    Exit For
                End If
            Next
            If tmpIndex <> -1 Then
                DefDet.RemoveAt(tmpIndex)
            End If
            ' The file is rewritten even when nothing matched, and the remaining records are
            ' renumbered from Def_Set0.
            WriteSettings()
        End Function

        ''' <summary>
        ''' Loads DefSet.xml into DefDet and tmpEnvType. A new record starts at each element whose
        ''' name begins with Def_Set, and the field elements that follow are assigned to it.
        ''' </summary>
        Function ReadSettings()
            Dim objMW As Def_Setting
            Dim objSetting As New XmlReaderSettings
            objSetting.IgnoreComments = True
            ' If the file is missing, nothing is read and DefDet keeps its current contents.
            If File.Exists(FNameStr) Then
                Dim objReader As XmlReader = XmlReader.Create(FNameStr, objSetting)
                Try

                ' The root is expected to be the third node: the XML declaration, the line break
                ' after it, then Default_Set, which is the layout WriteSettings produces.
                objReader.Read()
                objReader.Read()
                objReader.Read()
                ' If the third node has no Environment attribute, GetAttribute returns Nothing and
                ' ToString throws; the Finally block still closes the reader, and DefDet is left
                ' unchanged because it has not been cleared yet.
                tmpEnvType = objReader.GetAttribute("Environment").ToString

                ' The list is cleared only after the header has been read successfully, so it is
                ' replaced by the file's records rather than added to.
                DefDet.Clear()
                While objReader.Read()
                    ' End tags are skipped. Whitespace and text nodes have an empty LocalName,
                    ' match no case below, and are ignored.
                    If objReader.NodeType <> XmlNodeType.EndElement Then
                        ' Compares only the first seven characters: "Def_Set12" gives "Def_Set"
                        ' and starts a record, while the root "Default_Set" gives "Default" and
                        ' does not.
                        If objReader.NodeType = XmlNodeType.Element And Left(objReader.LocalName, 7) = "Def_Set" Then
                            objMW = New Def_Setting
                            DefDet.Add(objMW)
                        End If
                        ' Field elements that appear before the first Def_Set entry are ignored,
                        ' because no record exists yet to receive them.
                        If Not objMW Is Nothing Then
                            Select Case objReader.LocalName
                                ' ReadElementString consumes the whole element and leaves the
                                ' reader on the node after its end tag; the loop's next Read then
                                ' steps one node further. This works because the indented file has
                                ' a whitespace node between siblings, so the next field element is
                                ' not passed over.
                                Case "ParameterTag" : objMW.ParameterTag = objReader.ReadElementString
                                Case "Category" : objMW.Category = objReader.ReadElementString
                                Case "Parameter_Name" : objMW.Parameter_Name = objReader.ReadElementString
                                Case "DefVal_ProdServer" : objMW.DefVal_ProdServer = objReader.ReadElementString
                                Case "DefVal_TestServer" : objMW.DefVal_TestServer = objReader.ReadElementString
                            End Select
                        End If
                    End If
                End While
                Finally
                    objReader.Close()
                End Try
            End If
        End Function

        ''' <summary>
        ''' Overwrites DefSet.xml with every record in DefDet under a Default_Set root that carries
        ''' the Environment attribute.
        ''' </summary>
        Function WriteSettings()
            Dim objWriterSettings As New XmlWriterSettings
            objWriterSettings.Indent = True
            objWriterSettings.NewLineOnAttributes = True
            Dim tmpIdx As Integer
            Dim objMW As Def_Setting
            Dim objXMLWriter As XmlWriter = XmlWriter.Create(FNameStr, objWriterSettings)

            Call objXMLWriter.WriteStartElement("Default_Set")
            ' The attribute comes from the module-level ServerType and is what ReadSettings later
            ' reads back into tmpEnvType.
            Call objXMLWriter.WriteAttributeString("Environment", ServerType)
            For tmpIdx = 0 To DefDet.Count - 1
                objMW = DefDet.Item(tmpIdx)
                ' Entries are named Def_Set0, Def_Set1, …, matching the prefix test in
                ' ReadSettings; the numbers follow the list's current positions.
                Call objXMLWriter.WriteStartElement("Def_Set" & tmpIdx.ToString)

                Call objXMLWriter.WriteStartElement("ParameterTag")
                Call objXMLWriter.WriteValue(objMW.ParameterTag)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("Category")
                Call objXMLWriter.WriteValue(objMW.Category)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("Parameter_Name")
                Call objXMLWriter.WriteValue(objMW.Parameter_Name)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("DefVal_ProdServer")
                Call objXMLWriter.WriteValue(objMW.DefVal_ProdServer)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("DefVal_TestServer")
                Call objXMLWriter.WriteValue(objMW.DefVal_TestServer)
                Call objXMLWriter.WriteEndElement()


                Call objXMLWriter.WriteEndElement()

            Next
            ' Closes the Default_Set root after the last entry, or directly after the attribute
            ' when the list is empty.
            Call objXMLWriter.WriteEndElement()

            ' Flush and Close write out the buffered document; until then the file on disk may be
            ' incomplete.
            Call objXMLWriter.Flush()
            Call objXMLWriter.Close()
            objXMLWriter = Nothing
        End Function
    End Class

    ''' <summary>
    ''' One alert-grid record for a product. Every field is kept as a string, including the Chk
    ''' values, and each defaults to "".
    ''' </summary>
    Public Class AlertGrid_Settings
        Public ProductName As String = ""
        Public DefAlertTicker As String = ""
        Public ChkLTPL As String = ""
        Public LTPL As String = ""
        Public ChkLTPM As String = ""
        Public LTPM As String = ""
        Public ChkQtyM As String = ""
        Public QtyM As String = ""
        Public ChkValM As String = ""
        Public ValM As String = ""
        Public ChkPriceM As String = ""
        Public PriceM As String = ""

    End Class
    ''' <summary>
    ''' Stores AlertGrid_Settings records in AlertGridSet.xml, keyed by ProductName, using the same
    ''' read-modify-rewrite pattern as DefaultSettings but without an environment attribute.
    ''' </summary>
    Public Class AlertSettingsGrid
        ''' <summary>
        ''' Fixed when the instance is created, from PathStr at that moment.
        ''' </summary>
        Dim FNameStr As String = PathStr & "\AlertGridSet.xml"
        Public DefDet As New ArrayList
        ''' <summary>
        ''' Re-reads the file and returns the last record whose ProductName equals the argument, or
        ''' Nothing if none does.
        ''' </summary>
        Public Function GetElementByName(ByVal tmpName As String) As Utility.AlertGrid_Settings
            ReadSettings()
            Dim I As Integer
            Dim objDefined As Utility.AlertGrid_Settings
            For I = 0 To DefDet.Count - 1
                If CType(DefDet(I), Utility.AlertGrid_Settings).ProductName = tmpName Then
                    objDefined = DefDet(I)
                End If
            Next
            Return objDefined
        End Function

        ''' <summary>
        ''' Appends a record without checking for an existing ProductName, reloading first only if
        ''' the file exists, then rewrites the file.
        ''' </summary>
        Public Function AddElement(ByVal tmpMW As Utility.AlertGrid_Settings)
            If File.Exists(FNameStr) Then
                ReadSettings()
            End If
            DefDet.Add(tmpMW)
            WriteSettings()
        End Function
        ''' <summary>
        ''' Replaces a product's record by deleting the first match and appending the new one; for
        ''' example [X, P, Y] with P updated becomes [X, Y, P]. Each step rewrites the file, so the
        ''' file is written twice.
        ''' </summary>
        Public Function SetElement(ByVal tmpMW As Utility.AlertGrid_Settings)
            DeleElement(tmpMW)
            AddElement(tmpMW)
        End Function

        ''' <summary>
        ''' Removes only the first record with the same ProductName, then rewrites the file whether
        ''' or not a record was removed.
        ''' </summary>
        Public Function DeleElement(ByVal tmpmw As Utility.AlertGrid_Settings)
            Dim tmpIdx As Integer
            Dim tmpIndex As Integer = -1

            ReadSettings()

            For tmpIdx = 0 To DefDet.Count - 1
                If CType(DefDet(tmpIdx), Utility.AlertGrid_Settings).ProductName = tmpmw.ProductName Then
                    tmpIndex = tmpIdx
                    Exit For
                End If
            Next
            If tmpIndex <> -1 Then
                DefDet.RemoveAt(tmpIndex)
            End If
            WriteSettings()
        End Function

        ''' <summary>
        ''' Reads from the very first node, with no fixed number of leading reads; a new record
        ''' starts at each element whose first seven characters are Alt_Grd.
        ''' </summary>
        Function ReadSettings()
            Dim objMW As AlertGrid_Settings
            Dim objSetting As New XmlReaderSettings
            objSetting.IgnoreComments = True
            If File.Exists(FNameStr) Then
                Dim objReader As XmlReader = XmlReader.Create(FNameStr, objSetting)
                Try

                ' Replaces the in-memory list with the file's contents instead of appending to it.
                DefDet.Clear()
                While objReader.Read()
                    If objReader.NodeType <> XmlNodeType.EndElement Then
                        ' The root "Alert_Grd" gives "Alert_G" and is not taken as a record, while
                        ' "Alt_Grd3" gives "Alt_Grd" and is.
                        If objReader.NodeType = XmlNodeType.Element And Left(objReader.LocalName, 7) = "Alt_Grd" Then
                            objMW = New AlertGrid_Settings
                            DefDet.Add(objMW)
                        End If
                        If Not objMW Is Nothing Then
                            Select Case objReader.LocalName
                                ' As in DefaultSettings, ReadElementString moves past the end tag,
                                ' and the loop's next Read relies on the whitespace node between
                                ' sibling fields.
                                Case "ProductName" : objMW.ProductName = objReader.ReadElementString
                                Case "DefAlertTicker" : objMW.DefAlertTicker = objReader.ReadElementString

                                Case "ChkLTPL" : objMW.ChkLTPL = objReader.ReadElementString
                                Case "LTPL" : objMW.LTPL = objReader.ReadElementString
                                Case "ChkLTPM" : objMW.ChkLTPM = objReader.ReadElementString
                                Case "LTPM" : objMW.LTPM = objReader.ReadElementString
                                Case "ChkQtyM" : objMW.ChkQtyM = objReader.ReadElementString
                                Case "QtyM" : objMW.QtyM = objReader.ReadElementString
                                Case "ChkValM" : objMW.ChkValM = objReader.ReadElementString
                                Case "ValM" : objMW.ValM = objReader.ReadElementString
                                Case "ChkPriceM" : objMW.ChkPriceM = objReader.ReadElementString
                                Case "PriceM" : objMW.PriceM = objReader.ReadElementString

                            End Select
                        End If
                    End If
                End While
                Finally
                    objReader.Close()
                End Try
            End If
        End Function

        ''' <summary>
        ''' Overwrites AlertGridSet.xml with every record in DefDet, each as an Alt_Grd entry
        ''' numbered by its list position.
        ''' </summary>
        Function WriteSettings()
            Dim objWriterSettings As New XmlWriterSettings
            objWriterSettings.Indent = True
            objWriterSettings.NewLineOnAttributes = True
            Dim tmpIdx As Integer
            Dim objMW As AlertGrid_Settings
            Dim objXMLWriter As XmlWriter = XmlWriter.Create(FNameStr, objWriterSettings)

            ' The root name must not begin with Alt_Grd, or ReadSettings would treat the root
            ' itself as a record.
            Call objXMLWriter.WriteStartElement("Alert_Grd")
            For tmpIdx = 0 To DefDet.Count - 1
                objMW = DefDet.Item(tmpIdx)
                Call objXMLWriter.WriteStartElement("Alt_Grd" & tmpIdx.ToString)

                Call objXMLWriter.WriteStartElement("ProductName")
                Call objXMLWriter.WriteValue(objMW.ProductName)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("DefAlertTicker")
                Call objXMLWriter.WriteValue(objMW.DefAlertTicker)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ChkLTPL")
                Call objXMLWriter.WriteValue(objMW.ChkLTPL)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("LTPL")
                Call objXMLWriter.WriteValue(objMW.LTPL)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ChkLTPM")
                Call objXMLWriter.WriteValue(objMW.ChkLTPM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("LTPM")
                Call objXMLWriter.WriteValue(objMW.LTPM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ChkQtyM")
                Call objXMLWriter.WriteValue(objMW.ChkQtyM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("QtyM")
                Call objXMLWriter.WriteValue(objMW.QtyM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ChkValM")
                Call objXMLWriter.WriteValue(objMW.ChkValM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ValM")
                Call objXMLWriter.WriteValue(objMW.ValM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("ChkPriceM")
                Call objXMLWriter.WriteValue(objMW.ChkPriceM)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("PriceM")
                Call objXMLWriter.WriteValue(objMW.PriceM)
                Call objXMLWriter.WriteEndElement()


                Call objXMLWriter.WriteEndElement()

            Next
            Call objXMLWriter.WriteEndElement()

            Call objXMLWriter.Flush()
            Call objXMLWriter.Close()
            objXMLWriter = Nothing
        End Function
    End Class

    ''' <summary>
    ''' The main alert options, kept as strings that are written and read back as they are.
    ''' </summary>
    Public Class AlertMainClass
        Public Confirmation As String = ""
        Public DefaultValue As String = ""
        Public OrderSubmitKey As String = ""
        Public Quantity As String = ""
        Public FlatFileDelimiters As String = ""
        Public TrendRelatedTo As String = ""
        Public BuyColor As String = ""
        Public CurrencyFormat As String = ""
        Public AltSetFlag As String = ""
        Public FailoverAction As String = ""
        Public SpreadAttemptOnce As String = ""
    End Class
    ''' <summary>
    ''' Stores AlertMainClass records in AlertMainSet.xml; records are told apart by their depth in
    ''' the file rather than by any key.
    ''' </summary>
    Public Class AlertMainSettingsClass
        Dim FileNameStr As String = PathStr & "\AlertMainSet.xml"
        Public AltDet As New ArrayList
        ''' <summary>
        ''' Reloads the file when it exists, appends the record, and rewrites the file.
        ''' </summary>
        Public Function AddElement(ByVal tmpMW As AlertMainClass)
            If File.Exists(FileNameStr) Then
                ReadSettings()
            End If
            AltDet.Add(tmpMW)
            WriteSettings()
        End Function
        ''' <summary>
        ''' Removes one existing record and then appends the given one, so a file holding a single
        ''' record with a non-empty Confirmation ends up holding only the new record.
        ''' </summary>
        Public Function SetElement(ByVal tmpMW As AlertMainClass)
            DeleElement(tmpMW)
            AddElement(tmpMW)
        End Function
        ''' <summary>
        ''' The argument's fields are not compared. The record removed is the first one in the file
        ''' whose Confirmation is non-empty, and the file is rewritten afterwards.
        ''' </summary>
        Public Function DeleElement(ByVal tmpmw As AlertMainClass)
            Dim tmpIdx As Integer
            Dim tmpIndex As Integer = -1

            ReadSettings()
            For tmpIdx = 0 To AltDet.Count - 1
                ' If every record has an empty Confirmation, nothing is removed, and a following
                ' AddElement makes the list grow by one.
                If CType(AltDet(tmpIdx), AlertMainClass).Confirmation <> "" Then
                    tmpIndex = tmpIdx
                    Exit For
                End If
            Next
            If tmpIndex <> -1 Then
                AltDet.RemoveAt(tmpIndex)
            End If
            WriteSettings()
        End Function

        ''' <summary>
        ''' Loads AlertMainSet.xml into AltDet, replacing its contents; a missing file leaves AltDet
        ''' as it is.
        ''' </summary>
        Public Function ReadSettings()
            Dim objAlert As AlertMainClass
            Dim objSetting As New XmlReaderSettings
            objSetting.IgnoreComments = True
            If File.Exists(FileNameStr) Then
                Dim objReader As XmlReader = XmlReader.Create(FileNameStr, objSetting)
                Try
                AltDet.Clear()
                While objReader.Read()
                    If objReader.NodeType <> XmlNodeType.EndElement Then
                        ' A new AlertMainClass is started for each entry element directly under the
                        ' root; fields that follow are assigned to the most recently started one.
                        If objReader.NodeType = XmlNodeType.Element And objReader.Depth = 1 Then
                            objAlert = New AlertMainClass
                            AltDet.Add(objAlert)
                        End If
                        If Not objAlert Is Nothing Then
                            Select Case objReader.LocalName
                                ' Field names are matched exactly; an element with any other name
                                ' is ignored and its field keeps the default "".
                                Case "Confirmation" : objAlert.Confirmation = objReader.ReadElementString
                                Case "DefaultValue" : objAlert.DefaultValue = objReader.ReadElementString
                                Case "OrderSubmitKey" : objAlert.OrderSubmitKey = objReader.ReadElementString
                                Case "Quantity" : objAlert.Quantity = objReader.ReadElementString
                                Case "FlatFileDelimiters" : objAlert.FlatFileDelimiters = objReader.ReadElementString
                                Case "TrendRelatedTo" : objAlert.TrendRelatedTo = objReader.ReadElementString
                                Case "BuyColor" : objAlert.BuyColor = objReader.ReadElementString
                                Case "CurrencyFormat" : objAlert.CurrencyFormat = objReader.ReadElementString
                                Case "AltSetFlag" : objAlert.AltSetFlag = objReader.ReadElementString
                                Case "FailoverAction" : objAlert.FailoverAction = objReader.ReadElementString
                                Case "SpreadAttemptOnce" : objAlert.SpreadAttemptOnce = objReader.ReadElementString
                            End Select
                        End If
                    End If
                End While
                Finally
                    objReader.Close()
                End Try
            End If
        End Function
        ''' <summary>
        ''' Overwrites AlertMainSet.xml with every record in AltDet under an AlertMain root.
        ''' </summary>
        Public Function WriteSettings()
            Dim objWriterSettings As New XmlWriterSettings
            objWriterSettings.Indent = True
            objWriterSettings.NewLineOnAttributes = True
            Dim tmpIdx As Integer
            Dim objAlert As AlertMainClass
            Dim objXMLWriter As XmlWriter = XmlWriter.Create(FileNameStr, objWriterSettings)

            Call objXMLWriter.WriteStartElement("AlertMain")
            For tmpIdx = 0 To AltDet.Count - 1
                objAlert = AltDet.Item(tmpIdx)
                ' Entries are named Al0, Al1, …; ReadSettings recognises them by depth 1, so these
                ' names only need to be distinct elements directly under the root.
                Call objXMLWriter.WriteStartElement("Al" & tmpIdx.ToString)

                Call objXMLWriter.WriteStartElement("Confirmation")
                Call objXMLWriter.WriteValue(objAlert.Confirmation)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("DefaultValue")
                Call objXMLWriter.WriteValue(objAlert.DefaultValue)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("OrderSubmitKey")
                Call objXMLWriter.WriteValue(objAlert.OrderSubmitKey)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("Quantity")
                Call objXMLWriter.WriteValue(objAlert.Quantity)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("FlatFileDelimiters")
                Call objXMLWriter.WriteValue(objAlert.FlatFileDelimiters)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("TrendRelatedTo")
                Call objXMLWriter.WriteValue(objAlert.TrendRelatedTo)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("BuyColor")
                Call objXMLWriter.WriteValue(objAlert.BuyColor)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("CurrencyFormat")
                Call objXMLWriter.WriteValue(objAlert.CurrencyFormat)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("AltSetFlag")
                Call objXMLWriter.WriteValue(objAlert.AltSetFlag)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("FailoverAction")
                Call objXMLWriter.WriteValue(objAlert.FailoverAction)
                Call objXMLWriter.WriteEndElement()

                Call objXMLWriter.WriteStartElement("SpreadAttemptOnce")
                Call objXMLWriter.WriteValue(objAlert.SpreadAttemptOnce)
                Call objXMLWriter.WriteEndElement()

                ' Closes the Al entry element; forgetting it would move later entries one level
                ' deeper, and ReadSettings would no longer see them as records.
                Call objXMLWriter.WriteEndElement()
            Next
            Call objXMLWriter.WriteEndElement()

            Call objXMLWriter.Flush()
            Call objXMLWriter.Close()
            objXMLWriter = Nothing
        End Function
    End Class

End Module

    ''' <summary>
    ''' Paints the Spread grid's selection as a translucent dark fill with a white two-pixel band
    ''' along its top and bottom edges.
    ''' </summary>
    Public Class SelectionRenderer
        Implements FarPoint.Win.Spread.ISelectionRenderer

        Public Sub PaintSelection(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) Implements FarPoint.Win.Spread.ISelectionRenderer.PaintSelection
            ' An alpha of 100 out of 255 lets the cell contents show through the ControlDark tint.
            Dim fillBrush As New SolidBrush(Color.FromArgb(100, SystemColors.ControlDark))
            g.FillRectangle(fillBrush, x, y, width, height)
            ' The brush is created on every paint and disposed here; the Brushes.White used below
            ' is a shared system brush and is not disposed.
            fillBrush.Dispose()
            ' For a selection at y = 10 with height 20, the white bands cover rows 10–11 and
            ' 28–29; when the height is under 4, the two bands overlap.
            g.FillRectangle(Brushes.White, x, y, width, 2)
            g.FillRectangle(Brushes.White, x, y + height - 2, width, 2)
        End Sub
    End Class
