' Handlers and file routines for the main MDI window. Menu clicks open forms either as centred MDI
' children of this window or as modal dialogs, and several shortcut items simply forward to other
' click handlers. SaveLayoutToFile and ReadLayoutSetFromFile write and restore SaveLayout.txt: a
' save-on-exit flag line, an events-log line, a line of ticker flags, then one line per Market
' Watch window. The pending-order routines rewrite order files in the PathStr folder through the
' shared temp file tmp.seldarex, either reducing an order's quantity or moving the order to the
' returned-orders file.
Imports System.Text

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets MdiParent before Show so the form opens inside this window. The picture box is sent
    ''' back so it does not cover the child. Setting WindowState to Normal after Show restores the
    ''' form if it was left minimized or maximized.
    ''' </summary>
    Private Sub SubmitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SubmitToolStripMenuItem.Click
        frmErrDailySubmit.MdiParent = Me
        Me.PictureBox1.SendToBack()
        frmErrDailySubmit.BringToFront()

        frmErrDailySubmit.Dock = DockStyle.None
        frmErrDailySubmit.StartPosition = FormStartPosition.CenterScreen
        frmErrDailySubmit.Show()

        frmErrDailySubmit.WindowState = FormWindowState.Normal

    End Sub

    ''' <summary>
    ''' Opens its form the same way as the submit item above: as a centred, normal-state MDI child
    ''' placed in front of the background picture.
    ''' </summary>
    Private Sub DefaultSToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles DefaultSToolStripMenuItem.Click
        frmDefaultTagSet.MdiParent = Me
        Me.PictureBox1.SendToBack()
        frmDefaultTagSet.BringToFront()

        frmDefaultTagSet.Dock = DockStyle.None
        frmDefaultTagSet.StartPosition = FormStartPosition.CenterScreen
        frmDefaultTagSet.Show()

        frmDefaultTagSet.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' ShowDialog opens this form modally, outside the MDI area, and blocks until it is closed.
    ''' </summary>
    Private Sub SingleQueryForAllFlatFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SingleQueryForAllFlatFilesToolStripMenuItem.Click
        frmMELMEVIA.StartPosition = FormStartPosition.CenterScreen
        frmMELMEVIA.ShowDialog()
    End Sub

    Private Sub PrepareToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PrepareToolStripMenuItem1.Click
        frmNErrClientwisePosition.MdiParent = Me
        Me.PictureBox1.SendToBack()
        frmNErrClientwisePosition.BringToFront()

        frmNErrClientwisePosition.Dock = DockStyle.None
        ' The print button is hidden whenever the form is opened from this menu path.
        frmNErrClientwisePosition.BtnPrint.Visible = False
        frmNErrClientwisePosition.StartPosition = FormStartPosition.CenterScreen
        frmNErrClientwisePosition.Show()

        frmNErrClientwisePosition.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Opens its form as a centred, normal-state MDI child, in the same way as the other submit
    ''' item.
    ''' </summary>
    Private Sub SubmitToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SubmitToolStripMenuItem1.Click
        frmNErrDeliverySubmit.MdiParent = Me
        Me.PictureBox1.SendToBack()
        frmNErrDeliverySubmit.BringToFront()

        frmNErrDeliverySubmit.Dock = DockStyle.None
        frmNErrDeliverySubmit.StartPosition = FormStartPosition.CenterScreen
        frmNErrDeliverySubmit.Show()

        frmNErrDeliverySubmit.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Shown fires on the first display, so each session begins with an empty series filter file
    ''' and an empty fired-alert file.
    ''' </summary>
    Private Sub Start_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\Series_Filter.txt", "", False)
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\FiredAlert.txt", "", False)
    End Sub

    ''' <summary>
    ''' Only the first process named NIML is killed. WaitForExit makes sure it has ended before
    ''' Process1 starts, so the two never run at once.
    ''' </summary>
    Private Sub StartNIML()

        Dim procs() As Process = Process.GetProcessesByName("NIML")

        If (procs.Length > 0) Then
            procs(0).Kill()
            procs(0).WaitForExit()
        End If
        Process1.Start()
    End Sub

    ''' <summary>
    ''' This handler and the five after it add nothing of their own; each forwards the same sender
    ''' and event args to an existing click handler.
    ''' </summary>
    Private Sub OrdersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OrdersToolStripMenuItem.Click
        PendingOrderToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub StopLossOrdersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StopLossOrdersToolStripMenuItem.Click
        tsPendInstOrd_Click(sender, e)
    End Sub

    Private Sub ReturnedOrdersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReturnedOrdersToolStripMenuItem.Click
        RetToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub ReturnedInstOrdersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReturnedInstOrdersToolStripMenuItem.Click
        tsRetInstOrd_Click(sender, e)
    End Sub

    Private Sub BuyOrderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BuyOrderToolStripMenuItem.Click
        PlaceBuyOrdersToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub SellOrderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SellOrderToolStripMenuItem.Click
        PlaceSellOrdersToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub RemoveSeriesFilterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveSeriesFilterToolStripMenuItem.Click
        ' Clears the filter file in the same way as Start_Shown does at startup.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\Series_Filter.txt", "", False)
    End Sub

    ''' <summary>
    ''' Only the unchecked state is written here, as a lone "0" line that makes
    ''' ReadLayoutSetFromFile leave the option off. The full layout for the checked state is written
    ''' later by SaveLayoutToFile.
    ''' </summary>
    Private Sub SaveLayoutOnExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveLayoutOnExitToolStripMenuItem.Click
        If Not SaveLayoutOnExitToolStripMenuItem.Checked Then
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\SaveLayout.txt", "0" & vbCrLf, False)
        End If
    End Sub

    ''' <summary>
    ''' Writes the layout only when save-on-exit is checked; otherwise the file is left as it is.
    ''' Example output: "1", "1" (events log visible), "1,0,1" (market trades, self and spot
    ''' tickers), then one line per window such as "GOLD,10,20,300,200,MW". Each window line holds
    ''' name, X, Y, width, height and Tag.
    ''' </summary>
    Function SaveLayoutToFile() As Object
        Dim RetVal
        Dim strVal As String
        Dim acs
        Dim nm As String
        Dim ctr As Int32
        Dim clmn As String
        Dim ss As New StringBuilder

        Dim ci As System.Windows.Forms.ToolStripMenuItem
        Dim ciDC As System.Windows.Forms.ToolStripMenuItem
        Dim fr As System.Windows.Forms.Form
        Dim index As Int32
        Dim str As String
        Dim c_name As String

        If SaveLayoutOnExitToolStripMenuItem.Checked Then
            str = "1" & vbCrLf
            ss.Append(str)
            If TableLayoutPanel1.Visible Then
                str = "1" & vbCrLf
            Else
                str = "0" & vbCrLf
            End If

            ss.Append(str)
            str = IIf(MarketTradesTickerToolStripMenuItem.Checked, "1", "0") & ","

            str = str + (IIf(SelfTickerToolStripMenuItem.Checked, "1", "0") & ",")

            str = str + (IIf(SpotTickerToolStripMenuItem.Checked, "1", "0") & vbCrLf)
            ss.Append(str)
            str = ""
            ' Both plain and DC Market Watch windows match, because both titles begin with "Market
            ' Watch".
            For Each fr In Me.MdiChildren
                If Mid(fr.Text, 1, 12) = "Market Watch" Then
                    ' Character 16 is where the name starts after the 15-character "Market Watch [
                    ' " prefix, and the last two characters " ]" are dropped. For example, "Market
                    ' Watch [ GOLD ]" is saved as "GOLD".
                    ' A DC window's name starts at character 20, after "Market Watch (DC)[ ".
                    nm = Mid(fr.Text, IIf(Mid(fr.Text, 1, 19) = "Market Watch (DC)[ ", 20, 16))
                    nm = Microsoft.VisualBasic.Left(nm, Len(nm) - 2)

                    str = str & nm & ","

                    str = str & fr.Location.X.ToString & ","

                    str = str & fr.Location.Y.ToString & ","

                    str = str & fr.Size.Width.ToString & ","

                    str = str & fr.Size.Height.ToString & ","
                    ' The Tag goes last. ReadLayoutSetFromFile compares this sixth field with "MW"
                    ' to choose between the plain list and the DC list.
                    str = str + (fr.Tag + vbCrLf)
                End If

            Next
            ss.Append(str)
            ' False overwrites the file, so only the windows open at save time are kept.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\SaveLayout.txt", ss.ToString, False)
        End If
        SaveLayoutToFile = RetVal
    End Function

    ''' <summary>
    ''' Reverses SaveLayoutToFile. If the file is missing, it returns before changing anything.
    ''' </summary>
    Function ReadLayoutSetFromFile() As Object
        Dim RetVal

        Dim fileReader As String
        Dim ast As String
        Dim tickerchart() As String
        Dim passStr() As String
        Dim q = True
        Dim counter As Integer
        Dim ci As System.Windows.Forms.ToolStripMenuItem
        Dim fr As System.Windows.Forms.Form
        If Not My.Computer.FileSystem.FileExists(Init.PathStr & "\SaveLayout.txt") Then
            Exit Function
        End If
        fileReader = My.Computer.FileSystem.ReadAllText(Init.PathStr & "\SaveLayout.txt")
        ' With a String argument, VB passes only its first character, CR, to Split, so every piece
        ' after the first begins with LF. For example, "1" CR LF "1" CR LF "1,0,1" CR LF becomes
        ' "1", LF "1" and LF "1,0,1". Val skips a leading linefeed, so the flag lines still read
        ' correctly.
        passStr = fileReader.Split(vbCrLf)
        ast = passStr(0)

        ' When the first line is 0, q keeps its default True, so the events log is still shown at
        ' the end.
        If Val(ast) = 0 Then 'to save the current look and feel
            SaveLayoutOnExitToolStripMenuItem.Checked = False
        Else
            SaveLayoutOnExitToolStripMenuItem.Checked = True
            ast = passStr(1)
            q = IIf(Val(ast) = 1, True, False)
            ' A flag of 1 turns a ticker on, but a 0 only leaves the current state unchanged.
            tickerchart = passStr(2).ToString.Split(",")
            If Val(tickerchart(0)) = 1 Then
                MarketTradesTickerToolStripMenuItem.Checked = True
                panTicker_F.Visible = MarketTradesTickerToolStripMenuItem.Checked
                panTicker_F.Enabled = MarketTradesTickerToolStripMenuItem.Checked
            End If
            If Val(tickerchart(1)) = 1 Then
                SelfTickerToolStripMenuItem.Checked = True
                panTicker_SE.Visible = SelfTickerToolStripMenuItem.Checked
                panTicker_SE.Enabled = SelfTickerToolStripMenuItem.Checked
            End If
            ' The spot ticker is restored only when IsDCDayFlag is set.
            If IsDCDayFlag Then
                If Val(tickerchart(2)) = 1 Then
                    SpotTickerToolStripMenuItem.Checked = True
                    panTicker_SP.Visible = SpotTickerToolStripMenuItem.Checked
                    panTicker_SP.Enabled = SpotTickerToolStripMenuItem.Checked
                End If
            End If



        End If
        ' Window lines start at index 3, after the three settings lines.
        For i = 3 To passStr.Length - 1
            tickerchart = passStr(i).Split(",")
            ast = tickerchart(0)
            ' Pieces with fewer than six fields are skipped. This includes the lone LF left after
            ' the final CR.
            If tickerchart.Length >= 6 Then
                If tickerchart(5) = "MW" Then
                    ' The upper bound Count - 5 leaves the last four drop-down items out of the
                    ' search. A saved name is matched against each item's Text.
                    For counter = 0 To ToolStripDropDownButton1.DropDownItems.Count - 5
                        ci = ToolStripDropDownButton1.DropDownItems(counter)

                        ' Removes the LF that the CR-only split left at the start of the name.
                        ast = Replace(ast, vbLf, "")
                        If ci.Text = ast Then
                            ' Reuses the drop-down's own click handler with the matching item,
                            ' then looks for a child window with the matching title.
                            ToolStripDropDownButton1_DropDownItemClicked(ToolStripDropDownButton1, New System.Windows.Forms.ToolStripItemClickedEventArgs(ci))
                            ' From here ast holds the full title, so later items in this loop no
                            ' longer match it.
                            ast = "Market Watch [ " & ast & " ]"
                            For Each fr In Me.MdiChildren
                                If fr.Text = ast Then
                                    fr.Location = New Point(Val(tickerchart(1)), Val(tickerchart(2)))
                                    ' Fields 3 and 4 become the width and height.
                                    fr.Size = New Point(Val(tickerchart(3)), Val(tickerchart(4)))
                                End If
                            Next
                        End If

                    Next
                Else
                    ' Any tag other than "MW" goes to the DC list, and it only matches when
                    ' IsDCDayFlag is set.
                    For counter = 0 To ToolStripDropDownButtonDC.DropDownItems.Count - 5
                        ci = ToolStripDropDownButtonDC.DropDownItems(counter)

                        ast = Replace(ast, vbLf, "")
                        If ci.Text = ast And IsDCDayFlag Then
                            ToolStripDropDownButtonDC_DropDownItemClicked(ToolStripDropDownButtonDC, New System.Windows.Forms.ToolStripItemClickedEventArgs(ci))
                            ast = "Market Watch (DC)[ " & ast & " ]"
                            For Each fr In Me.MdiChildren
                                If fr.Text = ast Then
                                    fr.Location = New Point(Val(tickerchart(1)), Val(tickerchart(2)))
                                    fr.Size = New Point(Val(tickerchart(3)), Val(tickerchart(4)))
                                End If
                            Next
                        End If


                    Next
                End If
            End If

        Next
        ' Applies the events-log setting from the second line. In the shown case the height steps
        ' end at 125, with the toggle button set to "Down".
        If Not q Then
            TableLayoutPanel1.Visible = False
            EventsLogToolStripMenuItem.Checked = False
        Else
            TableLayoutPanel1.Visible = True
            EventsLogToolStripMenuItem.Checked = True
            TableLayoutPanel1.Height = 75
            TableLayoutPanel1.Height = 85
            TableLayoutPanel1.Height = 95
            TableLayoutPanel1.Height = 105
            TableLayoutPanel1.Height = 115
            TableLayoutPanel1.Height = 125
            btnDown_and_Up.Tag = "Down"
            btnDown_and_Up.Image = My.Resources.down_arrow1
        End If
    End Function

    ''' <summary>
    ''' For each of three pending files, copies every record to tmp.seldarex and subtracts PassQty
    ''' from each record whose order id matches. The id sits in field 7, 10 or 8, and the quantity
    ''' in field 2, 2 or 1. For example, quantity 10 with PassQty 4 writes 6, while PassQty 10 or
    ''' more leaves 0 or less and the record is dropped. A missing file is skipped.
    ''' </summary>
    Public Function DelPendOrdFromFile(ByVal OrdId As String, ByVal PassQty As Integer)
        Dim strVal As String
        Dim acs
        Dim nm As String
        Dim inst_name As String
        Dim ctr As Int32
        Dim clmn As String
        Dim ReadData1 As New List(Of String)
        Dim ReadData2 As New List(Of String)
        Dim serialcounter As New List(Of String)
        Dim tmValue As String
        Dim cntVal As Integer = 0
        Dim str As String
        Dim values() As String
        Dim vc As String
        Dim lot As Integer
        Dim flg As Boolean = False
        Dim res As DialogResult
        Dim TMPRATE As String
        Dim bf As New System.Text.StringBuilder
        Dim fileName As String
        Dim reader As System.IO.StreamReader
        Dim wrter As System.IO.StreamWriter
        Dim rec As String
        Dim prevQty As Integer = 0
        Dim tojoin As String
        Dim idx As Integer = 0

        fileName = PathStr & "\DL_PEND_ORD.dat"
        If System.IO.File.Exists(fileName) Then
            reader = New System.IO.StreamReader(fileName)
            wrter = New System.IO.StreamWriter(PathStr & "\tmp.seldarex", False)
            ' The first line is handled here and each later line inside the loop. ReadLine returns
            ' Nothing at the end of the file, which ends the loop.
            rec = reader.ReadLine()

            If Not (rec Is Nothing) Then
                values = rec.Split("|")

                If values(7).ToString <> OrdId Then
                    rec = Replace(rec, vbCrLf, "")
                    wrter.WriteLine(rec)
                Else
                    prevQty = Val(values(2))
                    If prevQty - PassQty > 0 Then
                        prevQty = prevQty - PassQty
                        ' The new quantity is stored back as text, and the record is rebuilt with
                        ' "|" between its fields.
                        values(2) = prevQty
                        tojoin = ""
                        For idx = 0 To values.Length - 1
                            If Not tojoin = "" Then
                                tojoin = tojoin & "|"
                            End If
                            tojoin = tojoin & values(idx).ToString

                        Next
                        wrter.WriteLine(tojoin)
                    End If
                End If
            End If
            Do While Not (rec Is Nothing)
                rec = reader.ReadLine()
                If Not (rec Is Nothing) Then
                    values = rec.Split("|")

                    If values(7).ToString <> OrdId Then
                        rec = Replace(rec, vbCrLf, "")
                        wrter.WriteLine(rec)
                    Else
                        prevQty = Val(values(2))
                        If prevQty - PassQty > 0 Then
                            prevQty = prevQty - PassQty
                            values(2) = prevQty
                            tojoin = ""
                            For idx = 0 To values.Length - 1
                                If Not tojoin = "" Then
                                    tojoin = tojoin & "|"
                                End If
                                tojoin = tojoin & values(idx).ToString


                            Next
                            wrter.WriteLine(tojoin)
                        End If
                    End If
                End If
            Loop
            reader.Close()
            ' The writer must be closed before the copy so that all lines are flushed to
            ' tmp.seldarex.
            wrter.Close()
            ' tmp.seldarex is rewritten in full and then copied over the source. Because all three
            ' files share tmp.seldarex, they must be processed one after another.
            System.IO.File.Copy(PathStr & "\tmp.seldarex", fileName, True)
        End If

        ' In the stop-loss file the order id is field 10, and the quantity is still field 2.
        fileName = PathStr & "\DL_PEND_SL_ORD.dat"
        If System.IO.File.Exists(fileName) Then
            reader = New System.IO.StreamReader(fileName)
            wrter = New System.IO.StreamWriter(PathStr & "\tmp.seldarex", False)
            rec = reader.ReadLine()

            If Not (rec Is Nothing) Then
                values = rec.Split("|")

                If values(10).ToString <> OrdId Then
                    rec = Replace(rec, vbCrLf, "")
                    wrter.WriteLine(rec)
                Else
                    prevQty = Val(values(2))
                    If prevQty - PassQty > 0 Then
                        prevQty = prevQty - PassQty
                        values(2) = prevQty
                        tojoin = ""
                        For idx = 0 To values.Length - 1
                            If Not tojoin = "" Then
                                tojoin = tojoin & "|"
                            End If
                            tojoin = tojoin & values(idx).ToString

                        Next
                        wrter.WriteLine(tojoin)
                    End If
                End If
            End If
            Do While Not (rec Is Nothing)
                rec = reader.ReadLine()
                If Not (rec Is Nothing) Then
                    values = rec.Split("|")

                    If values(10).ToString <> OrdId Then
                        rec = Replace(rec, vbCrLf, "")
                        wrter.WriteLine(rec)
                    Else
                        prevQty = Val(values(2))
                        If prevQty - PassQty > 0 Then
                            prevQty = prevQty - PassQty
                            values(2) = prevQty
                            tojoin = ""
                            For idx = 0 To values.Length - 1
                                If Not tojoin = "" Then
                                    tojoin = tojoin & "|"
                                End If
                                tojoin = tojoin & values(idx).ToString


                            Next
                            wrter.WriteLine(tojoin)
                        End If
                    End If
                End If
            Loop
            reader.Close()
            wrter.Close()
            System.IO.File.Copy(PathStr & "\tmp.seldarex", fileName, True)
        End If

        ' In the instrument file the order id is field 8 and the quantity is field 1.
        fileName = PathStr & "\DL_PEND_INST_ORD.dat"
        If System.IO.File.Exists(fileName) Then
            reader = New System.IO.StreamReader(fileName)
            wrter = New System.IO.StreamWriter(PathStr & "\tmp.seldarex", False)
            rec = reader.ReadLine()

            If Not (rec Is Nothing) Then
                values = rec.Split("|")

                If values(8).ToString <> OrdId Then
                    rec = Replace(rec, vbCrLf, "")
                    wrter.WriteLine(rec)
                Else
                    prevQty = Val(values(1))
                    If prevQty - PassQty > 0 Then
                        prevQty = prevQty - PassQty
                        values(1) = prevQty
                        tojoin = ""
                        For idx = 0 To values.Length - 1
                            If Not tojoin = "" Then
                                tojoin = tojoin & "|"
                            End If
                            tojoin = tojoin & values(idx).ToString
                        Next
                        wrter.WriteLine(tojoin)
                    End If
                End If
            End If
            Do While Not (rec Is Nothing)
                rec = reader.ReadLine()
                If Not (rec Is Nothing) Then
                    values = rec.Split("|")

                    If values(8).ToString <> OrdId Then
                        rec = Replace(rec, vbCrLf, "")
                        wrter.WriteLine(rec)
                    Else
                        prevQty = Val(values(1))
                        If prevQty - PassQty > 0 Then
                            prevQty = prevQty - PassQty
                            values(1) = prevQty
                            tojoin = ""
                            For idx = 0 To values.Length - 1
                                If Not tojoin = "" Then
                                    tojoin = tojoin & "|"
                                End If
                                tojoin = tojoin & values(idx).ToString


                            Next
                            wrter.WriteLine(tojoin)
                        End If
                    End If
                End If
            Loop
            reader.Close()
            wrter.Close()
            System.IO.File.Copy(PathStr & "\tmp.seldarex", fileName, True)
        End If
    End Function

    ''' <summary>
    ''' Does the same reduce-or-drop pass as DelPendOrdFromFile, but only on the DC pending file,
    ''' which uses the same layout as DL_PEND_ORD.dat: id in field 7, quantity in field 2.
    ''' </summary>
    Public Function DelPendDCOrdFromFile(ByVal OrdId As String, ByVal PassQty As Integer)
        Dim strVal As String
        Dim acs
        Dim nm As String
        Dim inst_name As String
        Dim ctr As Int32
        Dim clmn As String
        Dim ReadData1 As New List(Of String)
        Dim ReadData2 As New List(Of String)
        Dim serialcounter As New List(Of String)
        Dim tmValue As String
        Dim cntVal As Integer = 0
        Dim str As String
        Dim values() As String
        Dim vc As String
        Dim lot As Integer
        Dim flg As Boolean = False
        Dim res As DialogResult
        Dim TMPRATE As String
        Dim bf As New System.Text.StringBuilder
        Dim fileName As String
        Dim reader As System.IO.StreamReader
        Dim wrter As System.IO.StreamWriter
        Dim rec As String
        Dim prevQty As Integer = 0
        Dim tojoin As String
        Dim idx As Integer = 0


        fileName = PathStr & "\DL_PEND_ORD_DC.dat"
        If System.IO.File.Exists(fileName) Then
            reader = New System.IO.StreamReader(fileName)
            wrter = New System.IO.StreamWriter(PathStr & "\tmp.seldarex", False)
            rec = reader.ReadLine()

            If Not (rec Is Nothing) Then
                values = rec.Split("|")

                If values(7).ToString <> OrdId Then
                    rec = Replace(rec, vbCrLf, "")
                    wrter.WriteLine(rec)
                Else
                    prevQty = Val(values(2))
                    If prevQty - PassQty > 0 Then
                        prevQty = prevQty - PassQty
                        values(2) = prevQty
                        tojoin = ""
                        For idx = 0 To values.Length - 1
                            If Not tojoin = "" Then
                                tojoin = tojoin & "|"
                            End If
                            tojoin = tojoin & values(idx).ToString

                        Next
                        wrter.WriteLine(tojoin)
                    End If
                End If
            End If
            Do While Not (rec Is Nothing)
                rec = reader.ReadLine()
                If Not (rec Is Nothing) Then
                    values = rec.Split("|")

                    If values(7).ToString <> OrdId Then
                        rec = Replace(rec, vbCrLf, "")
                        wrter.WriteLine(rec)
                    Else
                        prevQty = Val(values(2))
                        If prevQty - PassQty > 0 Then
                            prevQty = prevQty - PassQty
                            values(2) = prevQty
                            tojoin = ""
                            For idx = 0 To values.Length - 1
                                If Not tojoin = "" Then
                                    tojoin = tojoin & "|"
                                End If
                                tojoin = tojoin & values(idx).ToString


                            Next
                            wrter.WriteLine(tojoin)
                        End If
                    End If
                End If
            Loop
            reader.Close()
            wrter.Close()
            ' Copying over the source replaces the DC pending file with the rewritten records.
            System.IO.File.Copy(PathStr & "\tmp.seldarex", fileName, True)
        End If

    End Function

    Private Sub MarketViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarketViewToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Matches the events-log part of ReadLayoutSetFromFile: unchecking hides the panel, and
    ''' checking shows it at height 125 with the button set to "Down".
    ''' </summary>
    Private Sub EventsLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EventsLogToolStripMenuItem.Click
        If Not EventsLogToolStripMenuItem.Checked Then
            TableLayoutPanel1.Visible = False
        Else
            TableLayoutPanel1.Visible = True
            TableLayoutPanel1.Height = 75
            TableLayoutPanel1.Height = 85
            TableLayoutPanel1.Height = 95
            TableLayoutPanel1.Height = 105
            TableLayoutPanel1.Height = 115
            TableLayoutPanel1.Height = 125
            btnDown_and_Up.Tag = "Down"
            btnDown_and_Up.Image = My.Resources.down_arrow1
        End If

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Unchecks the menu item so the check mark matches the hidden panel.
        EventsLogToolStripMenuItem.Checked = False
        TableLayoutPanel1.Visible = False
    End Sub

    Private Sub rtbTicker_SP_VisibleChanged(sender As Object, e As EventArgs) Handles rtbTicker_SP.VisibleChanged
        ' Each time the spot ticker becomes visible, its text is cleared and CurrSpotIndx restarts
        ' at 0.
        If Me.rtbTicker_SP.Visible Then
            Me.rtbTicker_SP.Text = ""
            CurrSpotIndx = 0
        End If
    End Sub

    Private Sub KeyboardShortcutsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KeyboardShortcutsToolStripMenuItem.Click
        frmShortcuts.StartPosition = FormStartPosition.CenterScreen
        frmShortcuts.ShowDialog()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentsToolStripMenuItem.Click
        ' Opens the help file with the Windows HTML Help viewer, maximized and focused.
        Shell("hh.Exe " & Init.PathStr & "\seldarex.chm", AppWinStyle.MaximizedFocus)
    End Sub

    Private Sub FiredAlertsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FiredAlertsToolStripMenuItem.Click
        frmReadFiredAlerts.StartPosition = FormStartPosition.CenterScreen
        frmReadFiredAlerts.ShowDialog()
    End Sub

    Private Sub AboutIXTAVELTraderWrokstationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutIXTAVELTraderWrokstationToolStripMenuItem.Click
        frmAbout.StartPosition = FormStartPosition.CenterScreen
        frmAbout.ShowDialog()


    End Sub

    ''' <summary>
    ''' Removes every record whose field 7 equals OrderId from the pending file. Each removed record
    ''' is appended to DL_RET_ORD.dat in the order 0,1,2,3,reason,8,4,10,5,6,7,9,12, so
    ''' OrderRetReasonId becomes the fifth field and field 11 is not carried over. Returns True
    ''' whenever it completes, even if the file is missing or nothing matched.
    ''' </summary>
    Public Function UpdatePendOrder_SMTP(ByVal OrderId As String, ByVal OrderRetReasonId As Integer) As Boolean

        Dim strVal As String
        Dim acs
        Dim nm As String
        Dim inst_name As String
        Dim ctr As Int32
        Dim clmn As String
        Dim ReadData1 As New List(Of String)
        Dim ReadData2 As New List(Of String)
        Dim serialcounter As New List(Of String)
        Dim tmValue As String
        Dim cntVal As Integer = 0
        Dim str As String
        Dim values() As String
        Dim vc As String
        Dim lot As Integer
        Dim flg As Boolean = False
        Dim res As DialogResult
        Dim TMPRATE As String
        Dim bf As New System.Text.StringBuilder
        Dim fileName As String
        Dim reader As System.IO.StreamReader
        Dim wrter As System.IO.StreamWriter
        Dim rec As String

        fileName = PathStr & "\DL_PEND_ORD.dat"

        If System.IO.File.Exists(fileName) Then
            ' Empties the temp file first. The writer below also opens it with append set to
            ' False.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)
            reader = New System.IO.StreamReader(fileName)
            wrter = New System.IO.StreamWriter(PathStr & "\tmp.seldarex", False)
            rec = reader.ReadLine()
            ' Unlike the deletion routines, this loop handles every line in one place, reading the
            ' next line at the bottom.
            Do While Not (rec Is Nothing)
                values = rec.Split("|")

                If values(7) <> OrderId Then
                    rec = Replace(rec, vbCrLf, "")
                    wrter.WriteLine(rec)
                Else
                    bf.Append(values(0).ToString & "|")
                    bf.Append(values(1).ToString & "|")
                    bf.Append(values(2).ToString & "|")
                    bf.Append(values(3).ToString & "|")
                    bf.Append(OrderRetReasonId.ToString & "|")
                    bf.Append(values(8).ToString & "|")
                    bf.Append(values(4).ToString & "|")
                    bf.Append(values(10).ToString & "|")
                    bf.Append(values(5).ToString & "|")
                    bf.Append(values(6).ToString & "|")
                    bf.Append(values(7).ToString & "|")
                    bf.Append(values(9).ToString & "|")
                    ' Each returned record ends with CR LF, so several matches become separate
                    ' lines.
                    bf.Append(values(12).ToString & vbCrLf)

                End If

                rec = reader.ReadLine()
            Loop
            reader.Close()
            wrter.Close()
            System.IO.File.Copy(PathStr & "\tmp.seldarex", fileName, True)
            ' True appends, so returned orders build up over time. If nothing matched, an empty
            ' string is appended and the file is unchanged.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_ORD.dat", bf.ToString, True)
        End If
        Return True

    End Function


End Class
