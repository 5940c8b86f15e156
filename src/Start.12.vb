' Adjusts which menu items and toolbar buttons of this MDI parent form are shown and usable, and
' refreshes the grids of open child windows. SetMenuOption is the entry point: it makes every item
' in the main drop-down menus visible and enables or disables them by Flag. When Flag is True it
' narrows access through SetCustodianMenu and SetMembWiseMenu. It always ends with
' DisableMenuOption, whose fixed settings override the earlier ones. The rules come from shared
' values such as CustodianFlag, MemberCd, TraderCd, ClrMemberCd, GrpAdminFlag, DealerType and
' IsDCDayFlag, and the code writes gAdminFlag.
Imports SELDAREX.modCommon
Imports System.Drawing.Printing
Imports PRN = SELDAREX.Printer
Imports System.Net.Sockets
Imports FarPoint.Win
Imports SELDAREX.BLOWFISH
Imports vb = Microsoft.VisualBasic
Imports FarPoint.Win.Spread
Imports Microsoft.Win32

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Call with True to open menus to the current login and with False to lock them; the order of
    ''' the steps below matters because later steps overwrite earlier settings of the same items.
    ''' </summary>
    Public Function SetMenuOption(ByVal Flag As Boolean)
        Dim mnu As Object
        ' Every entry becomes visible, but log on, log off and exit keep their current Enabled
        ' state, so they stay usable even when Flag is False.
        For Each mnu In mnuAccess.DropDownItems
            mnu.Visible = True
            ' The exact type-name match means separators, and any subclass of ToolStripMenuItem,
            ' only get made visible here and never have Enabled changed.
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "LogOnToolStripMenuItem", "LogOffToolStripMenuItem", "ExitToolStripMenuItem"
                    Case Else
                        mnu.Enabled = Flag
                End Select
            End If
        Next mnu

        For Each mnu In MarketViewToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                ' Items with an empty Name keep their current Enabled state.
                If (mnu.Name = "") Then
                Else
                    mnu.Enabled = Flag
                End If
            End If
        Next mnu

        For Each mnu In WindowsToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                If (mnu.Name = "") Then
                Else
                    mnu.Enabled = Flag
                End If
            End If
        Next mnu

        For Each mnu In QueryToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                If (mnu.Name = "") Then
                Else
                    mnu.Enabled = Flag
                End If
            End If
        Next mnu

        For Each mnu In AdminToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                If (mnu.Name = "") Then
                Else
                    mnu.Enabled = Flag
                End If
            End If
        Next mnu

        ' This top-level Report menu is enabled regardless of Flag; SetCustodianMenu can disable
        ' it again when Flag is True, and DisableMenuOption hides it in every case.
        ReportToolStripMenuItem.Enabled = True
        For Each mnu In ReportToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                If (mnu.Name = "") Then
                Else
                    mnu.Enabled = Flag
                End If
            End If
        Next mnu

        For Each mnu In AlertToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                If (mnu.Name = "") Then
                Else
                    mnu.Enabled = Flag
                End If
            End If
        Next mnu
        For Each mnu In ProfileToolStripMenuItem.DropDownItems
            mnu.Visible = True
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    ' The default entry of the Profile menu keeps its state, like the log on and
                    ' exit entries above.
                    Case "DefaultSToolStripMenuItem"
                    Case Else
                        mnu.Enabled = Flag
                End Select
            End If
        Next mnu
        ToolStripDropDownButton1.Enabled = Flag
        ' Example: with Flag True and CustodianFlag True these four buttons become False, while
        ' ToolStripDropDownButton1 and the delivery button stay True.
        ToolStripSplitButton1.Enabled = Flag And Not CustodianFlag
        ToolStripButton3.Enabled = Flag And Not CustodianFlag
        ToolStripButton2.Enabled = Flag And Not CustodianFlag
        ToolStripButton4.Enabled = Flag And Not CustodianFlag
        ToolStripButton1.Enabled = Flag And Not CustodianFlag
        ToolStripDropDownButtonDC.Enabled = Flag

        If Flag Then
            SetCustodianMenu()
            ' When the member code differs from the trader code, member-wide queries, limits and
            ' reports are disabled. The ElseIf runs only when the codes match, and it then
            ' disables TM limits if the member is not also the clearing member.
            If (MemberCd <> TraderCd) Then
                SetMembWiseMenu()
                gAdminFlag = False
            ElseIf (MemberCd <> ClrMemberCd) Then
                TMLimitsToolStripMenuItem.Enabled = Not Flag
            End If

            ' gAdminFlag changes only when Flag is True: it is True when the member and trader
            ' codes match and False otherwise; with Flag False it keeps its old value.
            If (MemberCd.Equals(TraderCd)) Then
                gAdminFlag = True
            End If


            ' Only the exact value "N" disables group queries and group trade reports; any other
            ' value, including an empty one, enables them.
            If (GrpAdminFlag = "N") Then
                GroupToolStripMenuItem.Enabled = False
                RepGroupTradesToolStrip.Enabled = False
            Else
                GroupToolStripMenuItem.Enabled = True
                RepGroupTradesToolStrip.Enabled = True
            End If

        End If


        ' These items are hidden and disabled whatever Flag is.
        MarketWatchQueryToolStripMenuItem.Enabled = False
        MarketWatchQueryToolStripMenuItem.Visible = False
        CostOfCarryToolStripMenuItem.Enabled = False
        CostOfCarryToolStripMenuItem.Visible = False
        ToolStripSeparator26.Visible = False
        ' Runs last, so its fixed visibility rules win over the Visible = True set by the loops
        ' above.
        DisableMenuOption()
    End Function

    ''' <summary>
    ''' Switches the menus between the custodian view and the normal view, using CustodianFlag. In
    ''' the Windows menu only the three institutional confirmation items appear for a custodian, and
    ''' everything else there, separators included, appears only for a non-custodian.
    ''' </summary>
    Public Sub SetCustodianMenu()
        Dim mnu As Object
        For Each mnu In WindowsToolStripMenuItem.DropDownItems
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "InstitutionalTradesConfirmationPendingToolStripMenuItem", "InstitutionalTradesConfirmationApprovedToolStripMenuItem", "InstitutionalTradesConfirmationRejectedToolStripMenuItem"
                        mnu.Visible = CustodianFlag
                    Case Else
                        mnu.Visible = Not CustodianFlag
                End Select
            ElseIf mnu.GetType().ToString() = "System.Windows.Forms.ToolStripSeparator" Then
                mnu.Visible = Not CustodianFlag
            End If
        Next mnu
        ' In the Query and Admin menus only the named items are touched; all other entries keep
        ' whatever visibility they already had.
        For Each mnu In QueryToolStripMenuItem.DropDownItems
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "MembersOrdersToolStripMenuItem", "MembersTradesToolStripMenuItem", "GroupToolStripMenuItem"
                        mnu.Visible = Not CustodianFlag
                End Select
            End If
        Next mnu
        For Each mnu In AdminToolStripMenuItem.DropDownItems
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "DailyMTMToolStripMenuItem"
                        mnu.Visible = Not CustodianFlag
                End Select
            End If
        Next mnu
        ' Disabling the top-level Report item blocks the whole report menu for a custodian,
        ' whatever its sub-items' states are.
        ReportToolStripMenuItem.Enabled = Not CustodianFlag
    End Sub

    ''' <summary>
    ''' Only disables the matched items and never re-enables them. Re-enabling depends on
    ''' SetMenuOption's loops running first with Flag True. Matching is by exact designer Name, so a
    ''' renamed item would no longer be caught.
    ''' </summary>
    Public Function SetMembWiseMenu()
        Dim mnu As Object
        For Each mnu In QueryToolStripMenuItem.DropDownItems
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "MembersOrdersToolStripMenuItem", "TMsTradesToolStripMenuItem", "MembersTradesToolStripMenuItem"
                        mnu.Enabled = False
                End Select
            End If
        Next mnu

        For Each mnu In AdminToolStripMenuItem.DropDownItems
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "TMLimitsToolStripMenuItem", "MemberTurnoverToolStripMenuItem", "CollateralToolStripMenuItem", "TraderToolStripMenuItem"
                        mnu.Enabled = False
                End Select
            End If
        Next mnu

        For Each mnu In ReportToolStripMenuItem.DropDownItems
            If mnu.GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                Select Case mnu.Name
                    Case "MnuRepMarginColreporting", "RepMemberOrderToolStrip", "RepTMTradesToolStrip", "RepMemberTradesToolStrip", "MnuRepCollStatus"
                        mnu.Enabled = False
                End Select
            End If
        Next mnu

    End Function

    ''' <summary>
    ''' Applies fixed visibility that does not depend on Flag, then per-dealer-type and delivery-day
    ''' adjustments. It always returns True.
    ''' </summary>
    Public Function DisableMenuOption() As Boolean

        TouchlineQueryToolStripMenuItem.Visible = False
        MarketWatchQueryToolStripMenuItem.Visible = False
        ToolStripSeparator7.Visible = False
        AssetViewToolStripMenuItem.Visible = False
        MarginViewToolStripMenuItem.Visible = False
        SpotPriceToolStripMenuItem.Visible = False
        CostOfCarryToolStripMenuItem.Visible = False
        ToolStripSeparator8.Visible = False
        ToolStripSeparator12.Visible = False
        BatchEntryToolStripMenuItem.Visible = True
        SpreadOrderBookPendingToolStripMenuItem.Visible = False
        SpreadTradeBookToolStripMenuItem.Visible = False
        ToolStripSeparator26.Visible = False
        tsPendInstOrd.Visible = False
        tsRetInstOrd.Visible = False
        ToolStripSeparator17.Visible = False
        PositionTransferToolStripMenuItem.Visible = False
        ErrorRectificationToolStripMenuItem.Visible = False
        InstitutionalTradesConfirmationPendingToolStripMenuItem.Visible = False
        InstitutionalTradesConfirmationApprovedToolStripMenuItem.Visible = False
        InstitutionalTradesConfirmationRejectedToolStripMenuItem.Visible = False
        ToolStripSeparator13.Visible = False

        ' Because this runs after SetMembWiseMenu, dealer types 1 and 2 get member orders and TM
        ' trades shown and enabled even when Flag is False or the member and trader codes differ.
        If (DealerType = 1 Or DealerType = 2) Then
            MembersOrdersToolStripMenuItem.Visible = True
            MembersOrdersToolStripMenuItem.Enabled = True
            TMsTradesToolStripMenuItem.Visible = True
            TMsTradesToolStripMenuItem.Enabled = True

        Else
            MembersOrdersToolStripMenuItem.Visible = False
            TMsTradesToolStripMenuItem.Visible = False
        End If
        MembersTradesToolStripMenuItem.Visible = False
        GroupToolStripMenuItem.Visible = False
        ToolStripSeparator14.Visible = False
        InstMasterToolStripMenuItem.Visible = False
        PendingSessionToolStripMenuItem.Visible = False
        ExchangeCalendarToolStripMenuItem.Visible = False
        SingleQueryForAllFlatFilesToolStripMenuItem.Visible = False

        AdminToolStripMenuItem.Visible = False
        ReportToolStripMenuItem.Visible = False
        AlertToolStripMenuItem.Visible = False
        RemoveSeriesFilterToolStripMenuItem.Visible = False
        PrintTradeOnlineToolStripMenuItem.Visible = False
        SpotTickerToolStripMenuItem.Visible = False
        ContentsToolStripMenuItem.Visible = False
        ImportantLinksToolStripMenuItem.Visible = False
        ToolStripSeparator25.Visible = False
        ' Example: DealerType 6 hides client code modification here, and the block below then
        ' hides the whole Windows menu as well.
        If DealerType = 5 Or DealerType = 8 Or DealerType = 6 Then
            ClientCodeModificationToolStripMenuItem.Visible = False
        Else
            ClientCodeModificationToolStripMenuItem.Visible = True
        End If


        ' Dealer type 6 gets a reduced layout: trading windows and member queries are hidden,
        ' while market summary, product and series masters and broadcast testing are shown.
        If DealerType = 6 Then 'Broadcast Reader 
            WindowsToolStripMenuItem.Visible = False
            ClientwisePositionToolStripMenuItem.Visible = False
            MarginUtilizationMTMToolStripMenuItem.Visible = False
            ToolStripSeparator13.Visible = False
            MarketSummaryToolStripMenuItem.Visible = True
            MembersOrdersToolStripMenuItem.Visible = False
            TMsTradesToolStripMenuItem.Visible = False
            MembersTradesToolStripMenuItem.Visible = False
            GroupToolStripMenuItem.Visible = False
            ToolStripSeparator14.Visible = True
            ProductMasterToolStripMenuItem.Visible = True
            SeriesMasterToolStripMenuItem.Visible = True
            InstMasterToolStripMenuItem.Visible = False
            ToolStripSeparator15.Visible = False
            PendingSessionToolStripMenuItem.Visible = False
            ExchangeCalendarToolStripMenuItem.Visible = False
            SingleQueryForAllFlatFilesToolStripMenuItem.Visible = False
            BroadcastTestingToolStripMenuItem.Visible = True
        End If


        ' The delivery menu and its toolbar button appear only when IsDCDayFlag is True.
        If IsDCDayFlag = False Then
            DeliveryToolStripMenuItem.Visible = False
            ToolStripDropDownButtonDC.Visible = False
        Else
            DeliveryToolStripMenuItem.Visible = True
            ToolStripDropDownButtonDC.Visible = True
        End If

        Return True
    End Function
    Private Sub DeleteMarketWatchToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteMarketWatchToolStripMenuItem.Click
        frmMWDel.StartPosition = FormStartPosition.CenterScreen
        ' ShowDialog blocks until the form is closed, so the reset below happens afterwards and
        ' applies to the next time this form object is shown.
        frmMWDel.ShowDialog()
        frmMWDel.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Reloads each open trade book child window; it does nothing if none is open.
    ''' </summary>
    Public Function ReReadTradeFile()
        Dim frmOpen As System.Windows.Forms.Form
        For Each frmOpen In Me.MdiChildren
            If (frmOpen.Name = "frmTradeBook") Then
                Dim frm As frmTradeBook
                ' Matching is by the child's Name property rather than its type; the assignment
                ' relies on a late-bound conversion from Form to frmTradeBook.
                frm = frmOpen
                frm.nFillGridData()
            End If
        Next
    End Function

    Public Function ReReadTradeDCFile()
        Dim frmOpen As System.Windows.Forms.Form
        For Each frmOpen In Me.MdiChildren
            If (frmOpen.Name = "frmTradeBookDC") Then
                Dim frm As frmTradeBookDC
                frm = frmOpen
                frm.nFillGridData()
            End If
        Next
    End Function

    ''' <summary>
    ''' Refreshes both the regular and the institutional pending-order windows in one pass over the
    ''' MDI children.
    ''' </summary>
    Public Function ReReadPendOrdFile()
        Dim frmOpen As System.Windows.Forms.Form
        For Each frmOpen In Me.MdiChildren
            If (frmOpen.Name = "frmPendingOrders") Then
                Dim frm As frmPendingOrders
                frm = frmOpen
                frm.nFillGridData()
            End If

            If (frmOpen.Name = "frmPendingInstOrders") Then
                Dim frm As frmPendingInstOrders
                frm = frmOpen
                frm.nFillGridData()
            End If
        Next
    End Function

    ''' <summary>
    ''' Same pattern for the delivery pending-order window, matched by its Name.
    ''' </summary>
    Public Function ReReadPendDCOrdFile()
        Dim frmOpen As System.Windows.Forms.Form
        For Each frmOpen In Me.MdiChildren
            If (frmOpen.Name = "frmPendingOrdersDC") Then
                Dim frm As frmPendingOrdersDC
                frm = frmOpen
                frm.nFillGridData()
            End If
        Next
    End Function

    ''' <summary>
    ''' Refreshes both the returned-order and returned institutional-order windows, each matched by
    ''' Name and reloaded through nFillGridData.
    ''' </summary>
    Public Function ReReadRetPendOrdFile()
        Dim frmOpen As System.Windows.Forms.Form

        For Each frmOpen In Me.MdiChildren
            If (frmOpen.Name = "frmReturnedOrders") Then
                Dim frm As frmReturnedOrders
                frm = frmOpen
                frm.nFillGridData()
            End If
            If (frmOpen.Name = "frmReturnedInstOrders") Then
                Dim frm As frmReturnedInstOrders
                frm = frmOpen
                frm.nFillGridData()
            End If
        Next
    End Function
End Class
