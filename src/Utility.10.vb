' Holds named market-watch layouts and per-contract quote values in MWClass objects, and keeps the
' layouts in an XML file. MWClass.SetVal lets a caller fill an object from key/value string pairs.
' MarketWatchSettings calls ReadSettings to reload its MWDet list before each lookup or change. It
' then edits the list in memory and saves it all back with WriteSettings.
#Region "Imports"

Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Excel
Imports System.Xml
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.ServiceProcess
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports FarPoint.Win.Spread.CellType.CalendarCellType
Imports System.Security.Principal
Imports System.Linq
Imports ISD.EXCLIENTLib
Imports System.Reflection

#End Region 'Imports Statement

Partial Module Utility

#Region "Class"

    Partial   Public Class MWClass

        ''' <summary>
        ''' Routes one key/value pair to the field whose Case text matches the key exactly; a key
        ''' with no Case, say "Colour", is ignored with no error. The function never sets a return
        ''' value, so callers get Nothing.
        ''' </summary>
        Function SetVal(ByVal KeyStr As String, ByVal Val As String)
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
                ' The key here is "Font" while the field is FONT, so a caller must use the Case
                ' spelling, not the field name.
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

                ' Keys from here on carry contract and quote data rather than layout settings, but
                ' they fill the same object.
                Case "ContractType"
                    ContractType = Val
                Case "ContractCode"
                    ContractCode = Val
                Case "ContractId"
                    ContractId = Val
                Case "ProductCode"
                    ProductCode = Val
                Case "BuySpread"
                    BuySpread = Val
                Case "BuyPrice"
                    BuyPrice = Val
                Case "BuyQty"
                    BuyQty = Val
                Case "SellSpread"
                    SellSpread = Val
                Case "SellPrice"
                    SellPrice = Val
                Case "SellQty"
                    SellQty = Val
                Case "LastTrdPrice"
                    LastTrdPrice = Val
                Case "ClosePrice"
                    ClosePrice = Val
                Case "DeviationPerc"
                    DeviationPerc = Val
                Case "HighPrice"
                    HighPrice = Val
                Case "LowPrice"
                    LowPrice = Val
                Case "CostOfCarry"
                    CostOfCarry = Val
                Case "MarketLot"
                    MarketLot = Val
                Case "ProductType"
                    ProductType = Val
                Case "Maturity"
                    Maturity = Val
                Case "UnderlyingCode"
                    UnderlyingCode = Val
                Case "UnderlyingValue"
                    UnderlyingValue = Val
                Case "ContractName"
                    ContractName = Val
                Case "PrevOpenInt"
                    PrevOpenInt = Val
                Case "OpenInt"
                    OpenInt = Val
                Case "ChangeInOpenInt"
                    ChangeInOpenInt = Val
                Case "PQF"
                    PQF = Val
                Case "TradingUnit"
                    TradingUnit = Val
                Case "Multiplier"
                    Multiplier = Val
                Case "VolTraded"
                    VolTraded = Val
                Case "ValTraded"
                    ValTraded = Val
                Case "AvgTrdPrice"
                    AvgTrdPrice = Val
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


    Partial Public Class MarketWatchSettings
        ''' <summary>
        ''' Set once when the instance is created, so a later change to PathStr does not move the
        ''' file for an existing instance.
        ''' </summary>
        Private FileNameStr As String = PathStr + "\MWConfig.xml"
        Public MWDet As New ArrayList

        ''' <summary>
        ''' Reloads, then scans the whole list without stopping, so if two entries share a name the
        ''' later one wins; with no match the result is Nothing.
        ''' </summary>
        Function GetElementByName(ByVal tmpName As String) As MWClass
            ReadSettings()
            For i = 0 To MWDet.Count - 1
                If CType(MWDet(i), MWClass).Name = tmpName Then
                    GetElementByName = CType(MWDet(i), MWClass)
                End If
            Next
        End Function
        ''' <summary>
        ''' Same scan as GetElementByName, but on IS_DEFAULT = "Y": the last flagged entry is
        ''' returned, or Nothing if none is flagged.
        ''' </summary>
        Function GetDefElement() As MWClass
            ReadSettings()
            For i = 0 To MWDet.Count - 1
                If CType(MWDet(i), MWClass).IS_DEFAULT = "Y" Then
                    GetDefElement = CType(MWDet(i), MWClass)
                End If
            Next
        End Function
        ''' <summary>
        ''' Reads first only when the file exists, so the first save starts from whatever MWDet
        ''' already holds. The entry is appended without a name check, so adding a name that is
        ''' already present leaves a duplicate.
        ''' </summary>
        Function AddElement(ByVal tmpMW As MWClass)
            If File.Exists(FileNameStr) Then
                ReadSettings()
            End If
            MWDet.Add(tmpMW)
            WriteSettings()
        End Function
        ''' <summary>
        ''' Replaces by name: the old entry is removed and the new one appended, so an updated
        ''' layout moves to the end of the list. The file is written twice, once in each step.
        ''' </summary>
        Function SetElement(ByVal tmpMW As MWClass)
            DeleElement(tmpMW)
            AddElement(tmpMW)
        End Function
        ''' <summary>
        ''' Removes only the first entry whose Name matches; any later entries with the same name
        ''' stay.
        ''' </summary>
        Function DeleElement(ByVal tmpmw As MWClass)
            Dim RemoveId As Integer = -1
            ReadSettings()
            For i = 0 To MWDet.Count - 1
                If CType(MWDet(i), MWClass).Name = tmpmw.Name Then
                    RemoveId = i
                    Exit For
                End If
            Next
            If RemoveId <> -1 Then
                MWDet.RemoveAt(RemoveId)
            End If
            ' Saves even when nothing was removed, which rewrites the file with the same list.
            WriteSettings()
        End Function
    End Class

#End Region 'Class

End Module
