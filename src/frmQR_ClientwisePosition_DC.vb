' Holds the state of a partial form class, including a route object whose events it can handle,
' data tables and a view, flags, and a pair of packet ids; the constructor only runs
' InitializeComponent.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Excel
Imports System.Drawing.Drawing2D
Imports System.IO.Compression
Imports System.Net.Sockets
Imports System.Data.SqlClient
Partial Public Class frmQR_ClientwisePosition_DC

    ''' <summary>
    ''' Being WithEvents, handlers with a Handles clause on this field get its events.
    ''' </summary>
    Public WithEvents UMSRouteObj As UMSRoute = New UMSRoute()

    Public UpdateFlag As Boolean = False
    Private tmpTable As New System.Data.DataTable()
    Private tmpDataView As DataView
    Dim tmpTableSpread As New System.Data.DataTable()

    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FindStr As String = ""
    Dim FormName As String = "Clientwise Position (Delivery Contract)"
    Dim tmpChange As Boolean
    Dim ExitFlag As Boolean
    Dim GridFillFlag As Boolean

    ''' <summary>
    ''' The reply id is 500 above the request id (5561 versus 5061).
    ''' </summary>
    Dim PacketRequestId As Integer = 5061
    Dim PacketReplyId As Integer = 5561
    Dim CurrReq As Integer
    Dim DailyFlag As Boolean = False
    Dim IdxSeriesArr As Integer

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
