Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents AddToPortfolioToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteFromPortfolioToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PortfolioStatusToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditPortfolioToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ListBox6 As ListBox
    Friend WithEvents AddToWatchlistToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteFromWatchlistToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WatchlistStatusToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Timer2 As Timer
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents ShowGraphToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewTradebookToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteFromTradebookToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewPortfolioToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewWatchlistToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewTradebookToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Timer3 As Timer
    Friend WithEvents ChangePeriodToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MonthToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MonthsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents YearToolStripMenuItem As ToolStripMenuItem
End Class
