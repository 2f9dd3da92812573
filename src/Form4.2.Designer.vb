Partial Class Form4
    Inherits System.Windows.Forms.Form

    Friend WithEvents EditPortfolioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ListBox6 As System.Windows.Forms.ListBox
    Friend WithEvents AddToWatchlistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteFromWatchlistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WatchlistStatusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewTradebookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteFromTradebookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewPortfolioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewWatchlistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewTradebookToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents ChangePeriodToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonthsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YearsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonthsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
