' Lets the user send a buy or sell position transfer for a chosen series and institutional client.
' Loading fills both lists from arrays and restores the form's position, closing saves it, and
' Escape closes the form. Buy and Sell share one handler that checks the inputs, builds the
' request bytes and dispatches them. It then waits for the reply using the form's Tag.
Option Explicit On 

Public Class frmPosXferEntry

    Private Sub frmPosXferEntry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
    End Sub

    Private Sub frmPosXferEntry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmPosXferEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        ' The form sees Escape first, whichever of its controls has focus.
        Me.KeyPreview = True
        ' The series downloaded at logon and the institutional clients replace the designer's items.
        cmbSeriesCode.Items.Clear()
        ' Index 0 is skipped, and every later series entry is listed.
        For i As Integer = 1 To SeriesArr.GetLength(0) - 1
            cmbSeriesCode.Items.Add(SeriesArr(i).SeriesCode)
        Next
        ' The client list also starts at index 1 but leaves out the last two entries of the array.
        For i As Integer = 1 To InstClientArr.GetLength(0) - 3
            cmbClientCode.Items.Add(InstClientArr(i).ClientCode)
        Next
    End Sub

    ''' <summary>
    ''' Sends one position transfer, request 1216 (reply 1316): after cSendArrOffset +0 series id,
    ''' +4 quantity, +8 price in hundredths, +12 client code (12 bytes), +24 "B" or "S". The reply's
    ''' code and text show in the feedback line.
    ''' </summary>
    Private Sub btnBuy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuy.Click, btnSell.Click
        Dim SendArr() As Byte
        Dim RcvArr() As Byte
        ' The checks run in order and only the first failure is shown, in which case nothing is
        ' sent.
        If cmbSeriesCode.SelectedIndex < 0 Then
            UpdateFBStatus(Label3, Label2, eFBStatus.eFBStatus_Error, "Please Select Series Code")
        ElseIf Val(ipOrdQty.Value) <= 0 Then
            UpdateFBStatus(Label3, Label2, eFBStatus.eFBStatus_Error, "Quantity cannot be zero.")
        ElseIf Val(ipOrdPrice.Value) <= 0 Then
            UpdateFBStatus(Label3, Label2, eFBStatus.eFBStatus_Error, "Price cannot be zero.")
        ElseIf cmbClientCode.SelectedIndex < 0 Then
            UpdateFBStatus(Label3, Label2, eFBStatus.eFBStatus_Error, "Please Enter Client Code")
        Else
            SendArr = GetSendArr(1216)
            Array.Copy(GetInt2ByteArr(GetSeriesIdFromSeriesCode(cmbSeriesCode.Text)), 0, SendArr, cSendArrOffset + 0, 4)
            Array.Copy(GetInt2ByteArr(CInt(Val(ipOrdQty.Value))), 0, SendArr, cSendArrOffset + 4, 4)
            ' Price goes as whole hundredths: 12.34 becomes 1234, and CInt rounds any smaller
            ' fraction.
            Array.Copy(GetInt2ByteArr(CInt(Val(ipOrdPrice.Value) * 100)), 0, SendArr, cSendArrOffset + 8, 4)
            ' Spaces become zero bytes after padding to 12, so spaces inside the code are zeroed
            ' too, and a longer code is cut to its first 12 bytes.
            Array.Copy(System.Text.Encoding.UTF8.GetBytes(cmbClientCode.Text.PadRight(12).Replace(" ", Chr(0))), 0, SendArr, cSendArrOffset + 12, 12)
            SendArr(cSendArrOffset + 24) = Asc(IIf(sender Is btnBuy, "B", "S"))
            ' A non-array placeholder in Tag marks the reply as still pending.
            Me.Tag = New Button
            ' A send counts as successful only if the returned count equals the whole buffer
            ' length.
            If Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 1216, 1316, Me, True, True) = SendArr.Length Then
                UpdateFBStatus(Label3, Label2, eFBStatus.eFBStatus_Warning, "Position Transfer Request Sent!, Waiting for Reply ....")
                ' Events keep being pumped while this handler waits for an array to replace the
                ' placeholder in Tag, and the form itself was passed to DispatchMsg.
                Do While Not Me.Tag.GetType.IsArray
                    Application.DoEvents()
                Loop
                RcvArr = Me.Tag
                ' Clearing Tag leaves it ready for the next request.
                Me.Tag = Nothing
                UpdateFBStatus(Label3, Label2, RcvArr)
            Else
                UpdateFBStatus(Label3, Label2, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If
        End If
    End Sub

End Class
