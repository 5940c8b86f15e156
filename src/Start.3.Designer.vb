Partial Class Start
    Inherits System.Windows.Forms.Form

    Friend WithEvents ExchangeMessagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveLayoutOnExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MarketTradesTickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelfTickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpotTickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents WindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsslConnStat As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PlaceBuyOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlaceSellOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchEntryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PendingOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PositionTransferToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorRectificationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents BuyOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SellOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents OrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopLossOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PositionTransferEntryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubmittedPositionTransferEntriesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClientwisePositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MembersOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TMsTradesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MembersTradesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProductMasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeriesMasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InstMasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MarketSummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PendingSessionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExchangeCalendarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SingleQueryForAllFlatFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TMLimitsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
