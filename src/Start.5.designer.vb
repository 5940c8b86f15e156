Partial Class Start
    Inherits System.Windows.Forms.Form

    Friend WithEvents DefaultSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuErrTradeBook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrepareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubmitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuErrClientwisePosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrepareToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubmitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubmittedErrorRectificationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ReturnedOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReturnedInstOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveSeriesFilterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FiredAlertsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KeyboardShortcutsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutIXTAVELTraderWrokstationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintTradeOnlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMarketWatchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UMSFetchTimer1 As System.Windows.Forms.Timer
    Friend WithEvents SpreadOrderBookPendingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpreadTradeBookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportantLinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DailyMTMToolStripMenuItem_old As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpreadOrderBookPendingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents TradeBookToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SpreadTradeBookToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents OptExeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AssOptToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As ToolStripSeparator
    Friend WithEvents PrepareSubmitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PrepareSubmitToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents tslEnv As ToolStripLabel
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents InstitutionalTradesConfirmationPendingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InstitutionalTradesConfirmationApprovedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InstitutionalTradesConfirmationRejectedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MarginViewToolStripMenuItem As ToolStripMenuItem
End Class
