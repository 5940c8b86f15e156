' Monitors spread orders on a 100 ms Windows Forms timer. Base series ids queued in MktChangeArr
' are matched into spread entries kept in OrdArr. Order replies, trades and cancels from the
' message router are buffered in two circular queues, and the next tick applies them to those
' entries. Each tick records order ids and report codes, adds traded quantity to each leg, then
' ages the entries and passes finished or stale ones to TradRcvd, which reports, logs and removes
' them. StartSpreadMon must run first, since it registers the message types and creates the timer.
' When legs fill unevenly, PlacePFRKOrder or PlacePFRCOrder sends one order for the difference and
' flags the entry, so later ticks track that square-off leg.
Option Strict Off
Option Explicit On 
Imports System.Math

Public Class compSpreadMon
	Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New(ByVal container As System.ComponentModel.IContainer)
		' Chains to the parameterless constructor, so InitializeComponent has run before the
		' component joins the container.
		MyClass.New()

		'Required for Windows.Forms Class Composition Designer support
		If (container IsNot Nothing) Then
			' Once added, disposing the container also disposes this component.
			container.Add(Me)
		End If

	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()

		'This call is required by the Component Designer.
		InitializeComponent()

	End Sub

	'Component overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If components IsNot Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			' Sits in Finally so the base cleanup still runs if disposing the inner container
			' throws.
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Component Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Component Designer.
	'It can be modified using the Component Designer.  Do not modify it
	'using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		MktChangeArr.Clear()
	End Sub

#End Region

	''' <summary>
	''' FIFO of base series ids. UpdateMktChangeArr appends to it and HandleSpread drains it from
	''' the front. Both sides SyncLock on the list object itself.
	''' </summary>
	Public MktChangeArr As New ArrayList
	Public OrdChangeArr As New ArrayList

	''' <summary>
	''' Declared WithEvents so SpreadTimer_Tick binds to whichever timer StartSpreadMon assigns
	''' here.
	''' </summary>
	Public WithEvents SpreadTimer As System.Windows.Forms.Timer
	''' <summary>
	''' Raw bytes of 1301 order replies, appended by UMSRouteObj_UMSArrived in RepPacketSize blocks
	''' and read back in the same block size by HandleSpread.
	''' </summary>
	Public OrdReplyArr As CirQueue = New CirQueue(5000)
	''' <summary>
	''' Raw bytes of every other registered message type (trades and cancel replies), queued the
	''' same way as OrdReplyArr.
	''' </summary>
	Public PostUMSFetchArr As CirQueue = New CirQueue(5000)

	Public WithEvents UMSRouteObj As New UMSRoute

	''' <summary>
	''' One spread: near-month and far-month legs, plus SQFInfo for a square-off order placed when
	''' the legs trade unevenly. SQFFlag decides which iteration counter HandleSpread advances and
	''' which branch TradRcvd takes.
	''' </summary>
	Public Structure structSpreadOrd
		Dim TranId As Long
		Dim SpreadSeriesId As Integer
		Dim SpreadType As String
		Dim Qty As Integer
		Dim NrMth As structOrd
		Dim FrMth As structOrd
		Dim ProcessedFlag As Boolean
		''' <summary>
		''' Count of ticks seen while SQFFlag is False. HandleSpread starts judging the entry for
		''' completion at 20.
		''' </summary>
		Dim ChkIterations As Integer
		Dim OrdType As String
		Dim ClientType As String
		Dim ClientCode As String
		Dim GroupId As Integer
		Dim SQFInfo As structOrd
		Dim SQFFlag As Boolean
		Dim SQFChkIterations As Integer
	End Structure

	''' <summary>
	''' Per-leg state. MsgTag links an order reply to the leg, the OrderId taken from that reply
	''' then links trades to it, and TradQty accumulates trade quantities.
	''' </summary>
	Public Structure structOrd
		Dim SeriesId As Integer
		Dim OrdType As String
		Dim Price As Decimal
		Dim MsgTag As Integer
		Dim RepCode As Integer
		Dim RepText As String
		Dim OrderId As String
		Dim OrdQty As Integer
		Dim TradQty As Integer
		Dim TranId As Integer
	End Structure

	''' <summary>
	''' Live spread entries. Indexes handed to TradRcvd and the Place functions are positions in
	''' this list, so they shift after any RemoveAt.
	''' </summary>
	Private OrdArr As New ArrayList

	Public Sub StartSpreadMon()
		UMSRouteObj.RegisterUMSType(1603)	'Cancel Order Reply
		UMSRouteObj.RegisterUMSType(1604)	'Trade Messages
		UMSRouteObj.RegisterUMSType(1301)	'Order Reply

		' Removing before adding keeps the router from holding this object twice when
		' StartSpreadMon is called again.
		Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
		Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

		' A new timer is made on each start. Tick is raised through the Windows message loop, so
		' HandleSpread runs on the thread that owns the timer.
		SpreadTimer = New System.Windows.Forms.Timer()
		SpreadTimer.Stop()
		SpreadTimer.Interval = 100
		SpreadTimer.Start()
	End Sub

	Public Sub StopSpreadMon()
		Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
		' Guards a stop that comes before any start, when no timer exists yet.
		If SpreadTimer IsNot Nothing Then
			SpreadTimer.Stop()
			SpreadTimer.Dispose()
		End If
	End Sub

	Private Sub SpreadTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpreadTimer.Tick
		HandleSpread()
	End Sub

	Private Sub HandleSpread()
		Dim BaseSeriesId As Integer
		Dim Looper As Integer
		Dim tempSpreadDet As structSpreadOrd
		Dim TempArr() As Byte
		Dim VerNo As Integer
		Dim NoOfMsgs As Integer
		Dim MsgCode As Integer
		Dim RepCode As Integer
		Dim StrToken As String
		Dim RepText As String
		Dim OrderNo As String
		Dim TempNumber As Integer
		Dim TradQty As Integer
		Dim loopstart As Integer
		Dim ExitFlag As Boolean
		Dim ErrResp As Boolean
		Dim TempMsgCode As Integer

		' The timer stays stopped for the whole pass and restarts at the end. A long pass, with
		' TradRcvd's message box or PlacePFRKOrder's sleep, therefore cannot start another tick
		' inside it.
		SpreadTimer.Stop()

		If MktChangeArr.Count > 0 Then
			ExitFlag = False

			' Reads the head under the lock, matches it outside the lock, then removes it under
			' the lock. Ids appended meanwhile are drained in the same pass.
			Do Until ExitFlag
				SyncLock MktChangeArr
					BaseSeriesId = Convert.ToInt32(MktChangeArr(0).ToString)
				End SyncLock

				' A series that CanPumpOrders rejects is still removed from the queue below, so
				' that market change is dropped rather than retried.
				If CanPumpOrders(BaseSeriesId) Then
					tempSpreadDet = New structSpreadOrd
					' An entry is kept only when the match succeeds and carries a positive
					' SpreadSeriesId.
					If MatchSpreadOrder(BaseSeriesId, tempSpreadDet) Then
						If tempSpreadDet.SpreadSeriesId > 0 Then
							OrdArr.Add(tempSpreadDet)
						End If
					End If
				End If

				SyncLock MktChangeArr
					MktChangeArr.RemoveAt(0)
					If MktChangeArr.Count = 0 Then
						ExitFlag = True
					End If
				End SyncLock

			Loop
		End If

		Dim CancelPrice As Decimal
		Dim OrdDet As structSpreadOrd

		If OrdReplyArr.CQ_Length > 10 Then
			NoOfMsgs = RepPacketSize

			Do Until OrdReplyArr.CQ_Length < NoOfMsgs
				TempArr = OrdReplyArr.CQ_Fetch(NoOfMsgs, False)
				' Reply layout as read here: message tag at byte 4, report code at 8, 40 bytes of
				' text at 12, 16-byte order number at 72.
				MsgCode = GetNumber(TempArr, 4, 4)
				RepCode = GetNumber(TempArr, 8, 4)
				StrToken = System.Text.Encoding.UTF8.GetString(TempArr, 12, 40)
				RepText = GetTrimmedStr32(StrToken)
				StrToken = System.Text.Encoding.UTF8.GetString(TempArr, 72, 16)
				OrderNo = GetTrimmedStr(StrToken)

				' The first entry with any leg carrying the tag wins. Near month is tested before
				' far month, then the square-off leg.
				For Looper = 0 To OrdArr.Count - 1
					OrdDet = OrdArr.Item(Looper)
					If OrdDet.NrMth.MsgTag = MsgCode Or OrdDet.FrMth.MsgTag = MsgCode Or OrdDet.SQFInfo.MsgTag = MsgCode Then
						If OrdDet.NrMth.MsgTag = MsgCode Then
							OrdDet.NrMth.RepCode = RepCode
							OrdDet.NrMth.RepText = RepText
							OrdDet.NrMth.OrderId = OrderNo
							UpdateOrderLogOrderId(OrdDet.NrMth.TranId, OrderNo)

						ElseIf OrdDet.FrMth.MsgTag = MsgCode Then
							OrdDet.FrMth.RepCode = RepCode
							OrdDet.FrMth.RepText = RepText
							OrdDet.FrMth.OrderId = OrderNo
							UpdateOrderLogOrderId(OrdDet.FrMth.TranId, OrderNo)
						ElseIf OrdDet.SQFInfo.MsgTag = MsgCode Then
							OrdDet.SQFInfo.RepCode = RepCode
							OrdDet.SQFInfo.RepText = RepText
							OrdDet.SQFInfo.OrderId = OrderNo
							UpdateOrderLogOrderId(OrdDet.SQFInfo.TranId, OrderNo)
						End If

						'Now we should update back the latest value to the OrdArr for next check
						OrdArr.Item(Looper) = OrdDet
						Exit For
					End If
				Next

				' Once a block is consumed, the limit drops to 4 if fewer than 4 bytes remain,
				' otherwise back to a full block. A partial block stays buffered until the rest
				' arrives.
				NoOfMsgs = 4
				If OrdReplyArr.CQ_Length >= 4 Then
					NoOfMsgs = RepPacketSize
				End If
			Loop
		End If

		If PostUMSFetchArr.CQ_Length > 10 Then
			NoOfMsgs = RepPacketSize

			Do Until PostUMSFetchArr.CQ_Length < NoOfMsgs
				TempArr = PostUMSFetchArr.CQ_Fetch(NoOfMsgs, False)
				TempMsgCode = GetNumber(TempArr, 4, 4)

				' Trade layout: traded quantity at byte 32, order number at 104.
				If TempMsgCode = 1604 Then '1604 Trade Message
					StrToken = System.Text.Encoding.UTF8.GetString(TempArr, 104, 16)
					OrderNo = GetTrimmedStr(StrToken)
					TradQty = GetNumber(TempArr, 32, 4)

					For Looper = 0 To OrdArr.Count - 1
						OrdDet = OrdArr.Item(Looper)
						' Trades are matched on order id, not message tag. That is why each reply
						' must be applied first, so the leg has its OrderId.
						If OrdDet.NrMth.OrderId = OrderNo Or OrdDet.FrMth.OrderId = OrderNo Then
							If OrdDet.NrMth.OrderId = OrderNo Then
								OrdDet.NrMth.TradQty += TradQty
								UpdateOrderLogTradeQty(OrdDet.NrMth.TranId, TradQty)
							Else
								OrdDet.FrMth.TradQty += TradQty
								UpdateOrderLogTradeQty(OrdDet.FrMth.TranId, TradQty)
							End If
							'Now we should update back the latest value to the OrdArr for next check
							OrdArr.Item(Looper) = OrdDet

							' Finishes when both legs reach the spread quantity or when the legs
							' are level. Example: Qty 5, near 3, far 0 keeps waiting; a far trade
							' of 3 makes 3 = 3 and finishes below 5. TradRcvd removes the entry,
							' so the Exit For stops the scan before it reads the shifted list.
							If ((OrdDet.NrMth.TradQty = OrdDet.Qty And OrdDet.FrMth.TradQty = OrdDet.Qty) Or (OrdDet.NrMth.TradQty = OrdDet.FrMth.TradQty)) Then
								TradRcvd(Looper)
							End If
							Exit For
						ElseIf (OrdDet.SQFInfo.OrderId = (OrderNo)) Then
							OrdDet.SQFInfo.TradQty += TradQty
							UpdateOrderLogTradeQty(OrdDet.SQFInfo.TranId, TradQty)
							OrdArr.Item(Looper) = OrdDet
							If OrdDet.SQFInfo.OrdQty = OrdDet.SQFInfo.TradQty Then
								TradRcvd(Looper)
								Exit For
							End If
						End If
					Next                   'Next Looper


				ElseIf TempMsgCode = 1603 Then 'Cancel Order Reply

					' A cancel reply carries its order number at byte 38. It is matched only
					' against square-off legs, and TradRcvd then reports by how much of that leg
					' traded.
					StrToken = System.Text.Encoding.UTF8.GetString(TempArr, 38, 16)
					OrderNo = GetTrimmedStr(StrToken)

					For Looper = 0 To OrdArr.Count - 1
						OrdDet = OrdArr.Item(Looper)
						If (OrdDet.SQFInfo.OrderId = (OrderNo)) Then
							TradRcvd(Looper)
							Exit For
						End If
					Next
				End If

				NoOfMsgs = 4
				If PostUMSFetchArr.CQ_Length >= 4 Then
					NoOfMsgs = RepPacketSize
				End If
			Loop
		End If

		' Ageing pass over every remaining entry.
		If OrdArr.Count = 0 Then
			ExitFlag = True
		Else
			ExitFlag = False
		End If

		Dim CheckReply As Boolean

		Looper = 0

		Do Until ExitFlag
			OrdDet = OrdArr.Item(Looper)
			If OrdDet.SQFFlag = False Then
				OrdDet.ChkIterations += 1
				OrdArr.Item(Looper) = OrdDet
				CheckReply = False
				' After 20 ticks, about two seconds at the 100 ms interval, the entry is finalised
				' if both legs have positive report codes, if nothing came back at all, if both
				' codes are -1, or if any leg traded. Example: near code 5 with far code 0 and no
				' trades meets none of these, so it is checked again next tick.
				If OrdDet.ChkIterations >= 20 Then
					If OrdDet.NrMth.RepCode > 0 And OrdDet.FrMth.RepCode > 0 Then
						CheckReply = True
					ElseIf (OrdDet.NrMth.RepCode = 0 And OrdDet.NrMth.TradQty = 0 And OrdDet.FrMth.RepCode = 0 And OrdDet.FrMth.TradQty = 0) Then
						CheckReply = True
					ElseIf OrdDet.NrMth.RepCode = -1 And OrdDet.FrMth.RepCode = -1 Then
						CheckReply = True
					ElseIf (OrdDet.NrMth.TradQty > 0 Or OrdDet.FrMth.TradQty > 0) Then
						CheckReply = True
					End If
				End If
			Else
				OrdDet.SQFChkIterations += 1
				OrdArr.Item(Looper) = OrdDet
				CheckReply = False
				' Square-off entries are finalised 20 ticks after SQFFlag was set, whatever
				' replies have arrived.
				If OrdDet.SQFChkIterations >= 20 Then
					CheckReply = True
				End If
			End If

			' Looper advances only when the entry stays. After TradRcvd's RemoveAt the next entry
			' moves into the same index. Example: with 3 entries, finalising index 0 leaves 2 and
			' index 0 is now the next one.
			If Not CheckReply Then
				Looper += 1
			Else
				TradRcvd(Looper)
			End If

			If OrdArr.Count = 0 Or Looper = OrdArr.Count Then
				ExitFlag = True
			End If
		Loop

		SpreadTimer.Start()
	End Sub

	''' <summary>
	''' Queues the id only when it is a base series, and always returns True. Duplicate ids are
	''' queued again, and HandleSpread processes each copy.
	''' </summary>
	Public Function UpdateMktChangeArr(ByVal BaseSeriesId As Integer) As Boolean
		Dim NoOfTakePos As Integer
		Dim Looper As Integer
		Dim ExistsFlag As Boolean = False

		If IsBaseSeries(BaseSeriesId) Then
			If Not ExistsFlag Then
				SyncLock MktChangeArr
					MktChangeArr.Add(BaseSeriesId)
				End SyncLock
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' True unless the user is logged out, the series is listed with status "S", the trader status
	''' is "S" or ExceedFlag is set. A series missing from SeriesArr does not block.
	''' </summary>
	Public Function CanPumpOrders(ByVal SeriesId As Integer) As Boolean
		Dim i As Integer
		Dim result As Boolean

		result = True
		If LogOnStatus = eLogOnStatus.LOGGED_OUT Then
			result = False
		End If

		For i = 0 To SeriesArr.Length - 1
			If SeriesArr(i).SeriesId = SeriesId Then
				If SeriesArr(i).SeriesStatus = "S" Then
					result = False
				End If
				Exit For
			End If
		Next i

		If TraderStatus = "S" Then
			result = False
		End If

		If ExceedFlag Then
			result = False
		End If

		Return result

	End Function

	''' <summary>
	''' Finalises the entry at OrdArrIdx: reports, updates the order data and usually removes it,
	''' which shifts every later index down by one.
	''' </summary>
	Public Function TradRcvd(ByVal OrdArrIdx As Integer) As Boolean
		Dim OrdDet As structSpreadOrd
		Dim tmpPendingQty As Integer
		Dim tmpQty As Integer


		OrdDet = OrdArr.Item(OrdArrIdx)
		' For "L" entries the quantity recorded is the matched pairs, min(near, far). For any
		' other type, the unmatched rest is reported as killed and the full Qty is recorded.
		' Example: Qty 10, near 7, far 4 gives a pending 6 and a recorded 10.
		If OrdDet.OrdType = "L" Then
			tmpQty = Min(OrdDet.NrMth.TradQty, OrdDet.FrMth.TradQty)
		Else
			tmpPendingQty = OrdDet.Qty - Min(OrdDet.NrMth.TradQty, OrdDet.FrMth.TradQty)
			tmpQty = OrdDet.Qty
		End If

		If OrdDet.SQFFlag = False Then

			If tmpPendingQty > 0 Then
				MsgBox("Spread Market order for:" & vbCrLf & "Quantity of " & tmpPendingQty.ToString & " got killed!", MsgBoxStyle.Information)
			End If

			OrdDet = OrdArr.Item(OrdArrIdx)

			' PlacePFRKOrder may set SQFFlag and write the entry back, hence the re-read. A
			' flagged entry stays in OrdArr and is aged as a square-off. With no imbalance or no
			' price, the flag stays False and the entry is removed.
			If gSquareOffFlag Then
				PlacePFRKOrder(OrdArrIdx)
				OrdDet = OrdArr.Item(OrdArrIdx)
			End If
			' With gSpreadAttemptOnce the full ordered quantity is recorded, otherwise the
			' quantity worked out above.
			If gSpreadAttemptOnce Then
				UpdateOrderData(OrdDet.TranId, OrdDet.Qty)
			Else
				UpdateOrderData(OrdDet.TranId, tmpQty)
			End If

			If OrdDet.SQFFlag = False Then
				SyncLock OrdArr
					OrdArr.RemoveAt(OrdArrIdx)
				End SyncLock
			End If
		Else
			' The square-off outcome is judged by traded versus ordered quantity: all traded, some
			' traded, or none.
			If OrdDet.SQFInfo.OrdQty = OrdDet.SQFInfo.TradQty Then
				MsgForSpreadOrderExecution(2002, "Square-off order executed successfully.", "Square-off order executed successfully.")
			ElseIf (OrdDet.SQFInfo.TradQty <> 0) Then
				MsgForSpreadOrderExecution(2003, "Square-off order executed partially.", "Square-off order executed partially.")
			Else
				MsgForSpreadOrderExecution(2004, "Square-off order failed.", "Square-off order failed.")
			End If
			If gSpreadAttemptOnce Then
				UpdateOrderData(OrdDet.TranId, OrdDet.Qty)
			Else
				UpdateOrderData(OrdDet.TranId, tmpQty)
			End If

			SyncLock OrdArr
				OrdArr.RemoveAt(OrdArrIdx)
			End SyncLock
		End If
		Return True
	End Function

	Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
		Dim retVal As Integer
		Dim TempArr() As Byte
		Dim ErrDesc As String = ""

		' The message is only queued here, a RepPacketSize block each; HandleSpread parses it on
		' the next tick.
		TempArr = UMSRouteObj.Fetch

		' Type 1301 goes to the reply queue; every other registered type goes to the trade/cancel
		' queue.
		If UMSType = 1301 Then OrdReplyArr.CQ_Append(TempArr, RepPacketSize) Else PostUMSFetchArr.CQ_Append(TempArr, RepPacketSize)
	End Sub

	''' <summary>
	''' Sends a single order for the leg imbalance on the leg that traded more. Example: near 5, far
	''' 2, SpreadType "S" sells 3 in the near month at its bid. Far ahead takes the opposite side in
	''' the far month. Level legs give Qty 0, and nothing is sent.
	''' </summary>
	Public Function PlacePFRCOrder(ByVal SpreadIdx As Integer) As Boolean
		Dim SpreadDet As structSpreadOrd
		Dim Qty As Integer
		Dim SeriesId As Integer
		Dim Looper As Integer
		Dim Price As Decimal = 0

		Dim OrdType As String
		Dim SendArr() As Byte
		Dim OrderStatus As Integer
		Dim TempArr() As Integer
		Dim TransTime As DateTime
		Dim tmpArr() As Byte
		Dim tmpReplArr() As Byte
		Dim TempStr As String
		Dim Flag As Boolean
		Dim VerNo As Integer
		Dim IndexOf1603 As Integer
		Dim TempNumber As Integer
		Dim Loopstart As Integer
		Dim TradQty As Integer
		Dim SpreadSeriesIdx As Integer
		Dim MsgTag As Integer

		SpreadDet = OrdArr.Item(SpreadIdx)

		If SpreadDet.NrMth.TradQty <> 0 Or SpreadDet.FrMth.TradQty <> 0 Then
			If SpreadDet.NrMth.TradQty > SpreadDet.FrMth.TradQty Then
				Qty = SpreadDet.NrMth.TradQty - SpreadDet.FrMth.TradQty
				SeriesId = SpreadDet.NrMth.SeriesId
				' IIf returns Object; Option Strict Off lets it convert to String.
				OrdType = IIf(SpreadDet.SpreadType = "S", "S", "B")

				SpreadSeriesIdx = GetSpreadSeriesIndex(SpreadDet.SpreadSeriesId)
				If OrdType = "S" Then
					Price = SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesArr(0).BidPrice
				Else
					Price = SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesArr(0).OfferPrice
				End If

				SpreadDet.SQFInfo.SeriesId = SeriesId
				SpreadDet.SQFInfo.OrdQty = Qty
				SpreadDet.SQFInfo.OrdType = OrdType

			Else
				Qty = SpreadDet.FrMth.TradQty - SpreadDet.NrMth.TradQty
				SeriesId = SpreadDet.FrMth.SeriesId
				OrdType = IIf(SpreadDet.SpreadType = "S", "B", "S")

				SpreadSeriesIdx = GetSpreadSeriesIndex(SpreadDet.SpreadSeriesId)
				If OrdType = "S" Then
					Price = SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesArr(0).BidPrice
				Else
					Price = SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesArr(0).OfferPrice
				End If

				SpreadDet.SQFInfo.SeriesId = SeriesId
				SpreadDet.SQFInfo.OrdQty = Qty
				SpreadDet.SQFInfo.OrdType = OrdType
			End If

			If Qty > 0 Then
				'Send PFRC Order
				SpreadDet.SQFFlag = True
				' A quoted price is multiplied by 100 before sending. When no quote exists, the
				' market-watch LastTradePrice is used as it stands.
				If Price = 0 Then
					For Looper = 0 To MWArr.Length - 1
						If MWArr(Looper).SeriesId = SeriesId Then
							Price = MWArr(Looper).LastTradePrice
							Exit For
						End If
					Next
				Else
					Price *= 100
				End If
				' From cSendArrOffset: series id, total qty, price and disclosed qty as 4-byte
				' integers, then two shorts, 16 spaces, a 12-byte client code, "GFD" and
				' single-byte flags.
				SendArr = GetSendArr(1201)
				' The tag is captured so the 1301 reply can be matched to SQFInfo in HandleSpread.
				SpreadDet.SQFInfo.MsgTag = gOrdMsgTag
				Array.Copy(GetInt2ByteArr(SeriesId), 0, SendArr, cSendArrOffset + 0, 4)
				Array.Copy(GetInt2ByteArr(Qty), 0, SendArr, cSendArrOffset + 4, 4) 'Total Qty
				Array.Copy(GetInt2ByteArr(Price), 0, SendArr, cSendArrOffset + 8, 4)
				Array.Copy(GetInt2ByteArr(Qty), 0, SendArr, cSendArrOffset + 12, 4) 'Disc.Qty
				Array.Copy(GetShort2ByteArr(0), 0, SendArr, cSendArrOffset + 16, 2)
				Array.Copy(GetShort2ByteArr(1), 0, SendArr, cSendArrOffset + 18, 2)
				Array.Copy(System.Text.Encoding.UTF8.GetBytes(Space(16)), 0, SendArr, cSendArrOffset + 20, 16)
				Array.Copy(System.Text.Encoding.UTF8.GetBytes(SpreadDet.ClientCode), 0, SendArr, cSendArrOffset + 36, 12)
				Array.Copy(System.Text.Encoding.UTF8.GetBytes("GFD"), 0, SendArr, cSendArrOffset + 48, 3)
				SendArr(cSendArrOffset + 51) = 0
				SendArr(cSendArrOffset + 52) = Asc(SpreadDet.ClientType)
				SendArr(cSendArrOffset + 53) = Asc("C")
				SendArr(cSendArrOffset + 54) = Asc(OrdType)
				SendArr(cSendArrOffset + 55) = Asc("N")
				SendArr(cSendArrOffset + 56) = Asc("N")
				OrderStatus = NIML_MsgBridge.DispatchMsg(SendArr, 1201, 1301, Nothing, True, True)
				' The log entry is linked to the parent TranId. The number returned becomes
				' SQFInfo.TranId, which later order-id and trade-quantity updates use.
				TradQty = Utility.GetLastGroup(SpreadDet.TranId)
				MsgTag = AddtoOrderLog(SpreadDet.TranId, 2, SeriesId, IIf(OrdType = "B", True, False), Qty, Price / 100, TradQty)
				SpreadDet.SQFInfo.TranId = MsgTag
				' The structure is a copy, so SQFFlag and SQFInfo reach OrdArr only through this
				' write-back.
				OrdArr.Item(SpreadIdx) = SpreadDet
			End If
		End If

	End Function

	''' <summary>
	''' Same imbalance and price logic as PlacePFRCOrder, but the entry in OrdArr is left unchanged.
	''' Instead it blocks, waiting for the reply and the trade and reading them straight from the
	''' queues.
	''' </summary>
	Public Function PlacePFRCOrder1(ByVal SpreadIdx As Integer) As Boolean

		Dim SpreadDet As structSpreadOrd
		Dim Qty As Integer
		Dim SeriesId As Integer
		Dim Looper As Integer
		Dim Price As Decimal = 0

		Dim OrdType As String
		Dim SendArr(68) As Byte
		Dim OrderStatus As Integer
		Dim TempArr() As Integer
		Dim TransTime As DateTime
		Dim tmpArr() As Byte
		Dim tmpReplArr() As Byte
		Dim OrderNo As String
		Dim Flag As Boolean
		Dim VerNo As Integer
		Dim IndexOf1603 As Integer
		Dim TempNumber As Integer
		Dim Loopstart As Integer
		Dim TradQty As Integer
		Dim TradedQty As Integer
		Dim MsgTag As Integer
		Dim Temp As Integer
		Dim SpreadSeriesIdx As Integer

		SpreadDet = OrdArr.Item(SpreadIdx)

		If SpreadDet.NrMth.TradQty <> 0 Or SpreadDet.FrMth.TradQty <> 0 Then
			If SpreadDet.NrMth.TradQty > SpreadDet.FrMth.TradQty Then
				Qty = SpreadDet.NrMth.TradQty - SpreadDet.FrMth.TradQty
				SeriesId = SpreadDet.NrMth.SeriesId
				OrdType = IIf(SpreadDet.SpreadType = "S", "S", "B")

				SpreadSeriesIdx = GetSpreadSeriesIndex(SpreadDet.SpreadSeriesId)
				'Infact, we can readily take the best buy / sell from bidding panel because the same were fetched when the last trade message was received
				If OrdType = "S" Then
					Price = SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesArr(0).BidPrice
				Else
					Price = SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesArr(0).OfferPrice
				End If
			Else
				Qty = SpreadDet.FrMth.TradQty - SpreadDet.NrMth.TradQty
				SeriesId = SpreadDet.FrMth.SeriesId
				OrdType = IIf(SpreadDet.SpreadType = "S", "B", "S")

				SpreadSeriesIdx = GetSpreadSeriesIndex(SpreadDet.SpreadSeriesId)
				If OrdType = "S" Then
					Price = SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesArr(0).BidPrice
				Else
					Price = SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesArr(0).OfferPrice
				End If
			End If

			If Price = 0 Then
				For Looper = 0 To MWArr.Length - 1
					If MWArr(Looper).SeriesId = SeriesId Then
						Price = MWArr(Looper).LastTradePrice
						Exit For
					End If
				Next
			Else
				Price *= 100
			End If


			If Qty > 0 Then
				'Send PFRC Order
				SendArr = GetSendArr(1201)
				SpreadDet.SQFInfo.MsgTag = gOrdMsgTag
				Array.Copy(GetInt2ByteArr(SeriesId), 0, SendArr, cSendArrOffset + 0, 4)
				Array.Copy(GetInt2ByteArr(Qty), 0, SendArr, cSendArrOffset + 4, 4) 'Total Qty
				Array.Copy(GetInt2ByteArr(Price), 0, SendArr, cSendArrOffset + 8, 4)
				Array.Copy(GetInt2ByteArr(Qty), 0, SendArr, cSendArrOffset + 12, 4) 'Disc.Qty
				Array.Copy(GetShort2ByteArr(0), 0, SendArr, cSendArrOffset + 16, 2)
				Array.Copy(GetShort2ByteArr(1), 0, SendArr, cSendArrOffset + 18, 2)
				Array.Copy(System.Text.Encoding.UTF8.GetBytes(Space(16)), 0, SendArr, cSendArrOffset + 20, 16)
				Array.Copy(System.Text.Encoding.UTF8.GetBytes(SpreadDet.ClientCode), 0, SendArr, cSendArrOffset + 36, 12)
				Array.Copy(System.Text.Encoding.UTF8.GetBytes("GFD"), 0, SendArr, cSendArrOffset + 48, 3)
				SendArr(cSendArrOffset + 51) = 0
				SendArr(cSendArrOffset + 52) = Asc(SpreadDet.ClientType)
				SendArr(cSendArrOffset + 53) = Asc("C")
				SendArr(cSendArrOffset + 54) = Asc(OrdType)
				SendArr(cSendArrOffset + 55) = Asc("N")
				SendArr(cSendArrOffset + 56) = Asc("N")
				OrderStatus = NIML_MsgBridge.DispatchMsg(SendArr, 1201, 1301, Nothing, True, True)
				TempNumber = GetLastGroup(SpreadDet.TranId)
				Temp = AddtoOrderLog(SpreadDet.TranId, 2, SeriesId, IIf(OrdType = "B", True, False), Qty, Price / 100, TempNumber)
				' Continues only when DispatchMsg returns the full buffer length.
				If OrderStatus = SendArr.Length Then
					' Spins until DateDiff in whole seconds turns negative. That takes between one
					' and two seconds, and the thread is blocked meanwhile.
					TransTime = Now.AddMilliseconds(1000)
					Do
						If DateDiff(DateInterval.Second, System.DateTime.Now, TransTime) < 0 Then
							Exit Do
						End If
					Loop
					If OrdReplyArr.CQ_Length > 10 Then
						tmpReplArr = New Byte(OrdReplyArr.CQ_Length - 1) {}
						Array.Copy(OrdReplyArr.CQ_Fetch(OrdReplyArr.CQ_Length - 1, True), 0, tmpReplArr, 0, OrdReplyArr.CQ_Length - 1)
						If tmpReplArr.Length > 0 Then
							Flag = False
							Looper = 0
							Do Until Flag = True
								' Walks length-prefixed records: next start = Looper + 4 + length.
								' Example: a length of 100 at 0 puts the next record at 104. The
								' Looper + 11 test keeps the tag read at Looper + 8 inside the
								' array.
								If Looper + 11 < tmpReplArr.Length Then
									If GetNumber(tmpReplArr, Looper + 8, 4) = gOrdMsgTag Then
										OrderNo = System.Text.Encoding.UTF8.GetString(tmpReplArr, Looper + 74, 16)
										Exit Do
									End If
									Looper = Looper + 4 + GetNumber(tmpReplArr, Looper, 4)
								Else
									Flag = True
								End If
							Loop

							' If no record matched, OrderNo is still Nothing. VB treats that as
							' equal to "", so this block is skipped.
							If OrderNo <> "" Then
								UpdateOrderLogOrderId(Temp, OrderNo)
								TransTime = Now.AddMilliseconds(1000)
								Do
									If DateDiff(DateInterval.Second, System.DateTime.Now, TransTime) < 0 Then
										Exit Do
									End If
								Loop
								tmpArr = New Byte(PostUMSFetchArr.CQ_Length - 1) {}
								Array.Copy(PostUMSFetchArr.CQ_Fetch(PostUMSFetchArr.CQ_Length - 1, True), 0, tmpArr, 0, PostUMSFetchArr.CQ_Length - 1)
								Flag = False
								Looper = 0
								Do Until Flag = True
									If Looper + 11 < tmpArr.Length Then
										' Within each record, the message code is at +8, the order
										' number at +42 and the traded quantity at +34.
										If GetNumber(tmpArr, Looper + 8, 4) = 1604 And System.Text.Encoding.UTF8.GetString(tmpArr, Looper + 42, 16) = OrderNo Then
											TradedQty = GetNumber(tmpArr, Looper + 34, 4)
											Exit Do
										End If
										Looper = Looper + 4 + GetNumber(tmpArr, Looper, 4)
									Else
										Flag = True
									End If
								Loop
								If TradedQty > 0 Then
									UpdateOrderLogTradeQty(Temp, TradedQty)
								End If
							End If

						End If
					End If
				End If
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' Describes the leg whose MsgTag matches, falling back to the square-off leg. Only the shared
	''' OrderInfoString is written.
	''' </summary>
	Public Function FillOrderInfoString(ByVal tmpOrdDet As structSpreadOrd, ByVal MsgTag As Integer) As Boolean
		Dim tmpOrderInfoString As String
		Dim SeriesId As Integer
		Dim Qty As Integer
		Dim Price As Decimal

		Dim OrdType As String
		If tmpOrdDet.NrMth.MsgTag = MsgTag Then
			SeriesId = tmpOrdDet.NrMth.SeriesId
			OrdType = tmpOrdDet.NrMth.OrdType
			Qty = tmpOrdDet.NrMth.OrdQty
			Price = tmpOrdDet.NrMth.Price
		ElseIf tmpOrdDet.FrMth.MsgTag = MsgTag Then
			SeriesId = tmpOrdDet.FrMth.SeriesId
			OrdType = tmpOrdDet.FrMth.OrdType
			Qty = tmpOrdDet.FrMth.OrdQty
			Price = tmpOrdDet.FrMth.Price
		Else
			SeriesId = tmpOrdDet.SQFInfo.SeriesId
			OrdType = tmpOrdDet.SQFInfo.OrdType
			Qty = tmpOrdDet.SQFInfo.OrdQty
			Price = tmpOrdDet.SQFInfo.Price
		End If
		tmpOrderInfoString = GetAssetCode(GetProductIdfromSeriesId(SeriesId)) & " "
		tmpOrderInfoString &= GetSeriesContractMonth(SeriesId) & " "
		tmpOrderInfoString += IIf(OrdType = "B", "Buy", "Sell") + " "
		' Shows the spread Qty, not the leg quantity, and divides the price by 100 with two
		' decimals. Example: 12345 becomes 123.45.
		tmpOrderInfoString &= tmpOrdDet.Qty.ToString.Trim & "@Rs. " & Format(Price / 100, "########0.00") & " "
		If tmpOrdDet.ClientType = "O" Then
			tmpOrderInfoString &= "OWN-" & tmpOrdDet.ClientType
		Else
			tmpOrderInfoString &= tmpOrdDet.ClientCode.TrimEnd & "-" & tmpOrdDet.ClientType
		End If
		OrderInfoString = tmpOrderInfoString
		Return True
	End Function

	''' <summary>
	''' Like PlacePFRCOrder, but the price comes from GetBestPrice for the quantity and the flag
	''' byte is "P". It returns FutureCancel after sending; with no imbalance it returns False.
	''' </summary>
	Public Function PlacePFRKOrder(ByVal SpreadIdx As Integer) As Boolean
		Dim FutureCancel As Boolean

		Dim SpreadDet As structSpreadOrd
		Dim Qty As Integer
		Dim SeriesId As Integer
		Dim Looper As Integer
		Dim Price As Decimal = 0
		Dim tmpNumber As Integer
		Dim OrdType As String
		Dim SendArr(68) As Byte
		Dim OrderStatus As Integer
		Dim TempArr() As Integer
		Dim TransTime As DateTime
		Dim tmpArr() As Byte
		Dim tmpReplArr() As Byte
		Dim TempStr As String
		Dim Flag As Boolean
		Dim VerNo As Integer
		Dim IndexOf1603 As Integer
		Dim TempNumber As Integer
		Dim ErrResp As Boolean
		Dim TempMsgCode As Integer
		Dim loopstart As Integer
		Dim TradQty As Integer
		Dim MsgTag As Integer
		Dim SpreadSeriesIdx As Integer
		Dim SpreadCancelArr() As Byte

		SpreadDet = OrdArr.Item(SpreadIdx)

		If SpreadDet.NrMth.TradQty <> 0 Or SpreadDet.FrMth.TradQty <> 0 Then
			System.Threading.Thread.Sleep(100) '1 milliseconds is not processing and hence added.
			If SpreadDet.NrMth.TradQty > SpreadDet.FrMth.TradQty Then
				Qty = SpreadDet.NrMth.TradQty - SpreadDet.FrMth.TradQty
				SeriesId = SpreadDet.NrMth.SeriesId
				OrdType = IIf(SpreadDet.SpreadType = "S", "S", "B")

				SpreadSeriesIdx = GetSpreadSeriesIndex(SpreadDet.SpreadSeriesId)
				If OrdType = "S" Then
					' A sell takes the best buy-side price ("B") and a buy takes the sell side.
					Price = GetBestPrice(SeriesId, "B", Qty)
				Else
					Price = GetBestPrice(SeriesId, "S", Qty)
				End If

			Else
				Qty = SpreadDet.FrMth.TradQty - SpreadDet.NrMth.TradQty
				SeriesId = SpreadDet.FrMth.SeriesId
				OrdType = IIf(SpreadDet.SpreadType = "S", "B", "S")

				SpreadSeriesIdx = GetSpreadSeriesIndex(SpreadDet.SpreadSeriesId)
				If OrdType = "S" Then
					Price = GetBestPrice(SeriesId, "B", Qty)
				Else
					Price = GetBestPrice(SeriesId, "S", Qty)
				End If
			End If
			SpreadDet.SQFInfo.SeriesId = SeriesId
			SpreadDet.SQFInfo.OrdQty = Qty
			SpreadDet.SQFInfo.OrdType = OrdType
			If Qty > 0 Then
				'Send PFRC Order
				'Condition added after GA as the function GetBestPrice return -1 if no opportunity found. 
				If Price = -1 Then
					MsgForSpreadOrderExecution(2001, "Opportunity not found.", "Opportunity not found.")
					Return True
				Else
					SpreadDet.SQFFlag = True
					SendArr = GetSendArr(1201)
					SpreadDet.SQFInfo.MsgTag = gOrdMsgTag
					Array.Copy(GetInt2ByteArr(SeriesId), 0, SendArr, cSendArrOffset + 0, 4)
					Array.Copy(GetInt2ByteArr(Qty), 0, SendArr, cSendArrOffset + 4, 4) 'Total Qty
					Array.Copy(GetInt2ByteArr(Price), 0, SendArr, cSendArrOffset + 8, 4)
					Array.Copy(GetInt2ByteArr(Qty), 0, SendArr, cSendArrOffset + 12, 4) 'Disc.Qty
					Array.Copy(GetShort2ByteArr(0), 0, SendArr, cSendArrOffset + 16, 2)
					Array.Copy(GetShort2ByteArr(1), 0, SendArr, cSendArrOffset + 18, 2)
					Array.Copy(System.Text.Encoding.UTF8.GetBytes(Space(16)), 0, SendArr, cSendArrOffset + 20, 16)
					Array.Copy(System.Text.Encoding.UTF8.GetBytes(SpreadDet.ClientCode), 0, SendArr, cSendArrOffset + 36, 12)
					Array.Copy(System.Text.Encoding.UTF8.GetBytes("GFD"), 0, SendArr, cSendArrOffset + 48, 3)
					SendArr(cSendArrOffset + 51) = 0
					SendArr(cSendArrOffset + 52) = Asc(SpreadDet.ClientType)
					SendArr(cSendArrOffset + 53) = Asc("P")
					SendArr(cSendArrOffset + 54) = Asc(OrdType)
					SendArr(cSendArrOffset + 55) = Asc("N")
					SendArr(cSendArrOffset + 56) = Asc("N")
					OrderStatus = NIML_MsgBridge.DispatchMsg(SendArr, 1201, 1301, Nothing, True, True)
					TradQty = Utility.GetLastGroup(SpreadDet.TranId)
					MsgTag = AddtoOrderLog(SpreadDet.TranId, 2, SeriesId, IIf(OrdType = "B", True, False), Qty, Price / 100, TradQty)
					SpreadDet.SQFInfo.TranId = MsgTag
					OrdArr.Item(SpreadIdx) = SpreadDet
					Return FutureCancel
				End If
			End If
		End If

	End Function

	''' <summary>
	''' Does nothing when the legs are level. Otherwise it looks up the spread's OrderId by TranId,
	''' works out which side failed, and queues a 270-byte 2001 message to Start.PostUMSFetchArr.
	''' </summary>
	Public Function MsgForSpreadOrderExecutionFailed(ByVal SpreadIdx As Integer) As Boolean
		Dim TempArr(269) As Byte
		Dim TempText As String
		Dim SpreadDet As structSpreadOrd

		SpreadDet = OrdArr.Item(SpreadIdx)
		If SpreadDet.FrMth.TradQty = SpreadDet.NrMth.TradQty Then
			Return True
		Else
			Dim cmdSpread As OleDb.OleDbCommand
			Dim Adp As OleDb.OleDbDataAdapter
			Dim DT As New DataTable
			Dim retVal As Integer
			Dim OrderId As String
			Dim StrSQL As String

			Dim OrdSide As String = ""

			StrSQL = "SELECT * FROM SpreadOrders " & _
			"WHERE TranId = ?"
			cmdSpread = New OleDb.OleDbCommand(StrSQL, Cn)
			cmdSpread.Parameters.Add("@TranId", OleDb.OleDbType.Integer).Value = CInt(SpreadDet.TranId)
			DT.Clear()
			Adp = New OleDb.OleDbDataAdapter(cmdSpread)
			Adp.Fill(DT)
			If DT.Rows.Count > 0 Then
				OrderId = DT.Rows(0).Item("OrderId")
			End If

			' Example: far 4, near 2 with SpreadType "S" reports a failed Buy. Level legs never
			' reach here.
			If SpreadDet.FrMth.TradQty > SpreadDet.NrMth.TradQty Then
				If SpreadDet.SpreadType = "S" Then
					OrdSide = "Buy"
				Else
					OrdSide = "Sell"
				End If
			ElseIf SpreadDet.FrMth.TradQty < SpreadDet.NrMth.TradQty Then
				If SpreadDet.SpreadType = "S" Then
					OrdSide = "Sell"
				Else
					OrdSide = "Buy"
				End If
			End If

			' Layout: four 4-byte integers at 0, 4, 8 and 12; 40-byte text at 16; 7-byte member
			' code at 56; 7-byte trader code at 63; 200-byte text at 70. Together they fill the
			' 270-byte array.
			Array.Copy(GetInt2ByteArr(266), 0, TempArr, 0, 4)
			Array.Copy(GetInt2ByteArr(2001), 0, TempArr, 4, 4)          'NoOpp
			Array.Copy(GetInt2ByteArr(5000), 0, TempArr, 8, 4)
			Array.Copy(GetInt2ByteArr(1), 0, TempArr, 12, 4)

			TempText = "Spread Order execution failed."
			Array.Copy(System.Text.Encoding.UTF8.GetBytes(TempText.Trim.PadRight(40)), 0, TempArr, 16, 40)
			' Pads to 7 with spaces, then turns every space into Chr(0), so the field ends
			' null-padded.
			Array.Copy(System.Text.Encoding.UTF8.GetBytes((MemberCd.Trim & Space(7 - MemberCd.Trim.Length)).Replace(" ", Chr(0))), 0, TempArr, 56, 7)
			Array.Copy(System.Text.Encoding.UTF8.GetBytes((TraderCd.Trim & Space(7 - TraderCd.Trim.Length)).Replace(" ", Chr(0))), 0, TempArr, 63, 7)
			TempText = "SPREAD ORDER " & OrderId.Trim & " EXECUTION FAILED." & _
				vbCrLf & "System failed to acquire " & OrdSide & " Leg."
			Array.Copy(System.Text.Encoding.UTF8.GetBytes(TempText.Trim.PadRight(200)), 0, TempArr, 70, 200)
			Start.PostUMSFetchArr.CQ_Append(TempArr, TempArr.GetLength(0))

			Return True
		End If
	End Function

	''' <summary>
	''' Queues the same 270-byte layout with the caller's code and texts. TradRcvd and
	''' PlacePFRKOrder use it to report outcomes.
	''' </summary>
	Public Function MsgForSpreadOrderExecution(ByVal MsgNo As Integer, ByVal RepText As String, ByVal ErrDesc As String) As Boolean
		Dim TempArr(269) As Byte
		Dim TempText As String
		Dim SpreadDet As structSpreadOrd

		Array.Copy(GetInt2ByteArr(266), 0, TempArr, 0, 4)
		Array.Copy(GetInt2ByteArr(MsgNo), 0, TempArr, 4, 4)
		Array.Copy(GetInt2ByteArr(5000), 0, TempArr, 8, 4)
		Array.Copy(GetInt2ByteArr(1), 0, TempArr, 12, 4)

		TempText = RepText
		Array.Copy(System.Text.Encoding.UTF8.GetBytes(TempText.Trim.PadRight(40)), 0, TempArr, 16, 40)
		Array.Copy(System.Text.Encoding.UTF8.GetBytes((MemberCd.Trim & Space(7 - MemberCd.Trim.Length)).Replace(" ", Chr(0))), 0, TempArr, 56, 7)
		Array.Copy(System.Text.Encoding.UTF8.GetBytes((TraderCd.Trim & Space(7 - TraderCd.Trim.Length)).Replace(" ", Chr(0))), 0, TempArr, 63, 7)
		TempText = ErrDesc
		Array.Copy(System.Text.Encoding.UTF8.GetBytes(TempText.Trim.PadRight(200)), 0, TempArr, 70, 200)
		' Appends the whole array as one record, unlike the RepPacketSize blocks written by
		' UMSRouteObj_UMSArrived.
		Start.PostUMSFetchArr.CQ_Append(TempArr, TempArr.GetLength(0))

		Return True
	End Function

End Class
