Partial Class Form13
    Inherits System.Windows.Forms.Form

    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteFromTradebookToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewPortfolioToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewWatchlistToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewTradebookToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ViewBuylistToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenInExcelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Timer5 As Timer
    Friend WithEvents Timer3 As Timer
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Timer4 As Timer
    Friend WithEvents Timer7 As Timer
    Friend WithEvents Timer6 As Timer
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripButton24 As ToolStripButton
    Friend WithEvents ToolStripButton52 As ToolStripButton
    Friend WithEvents BackgroundWorker3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Panel7 As Panel
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Label19 As Label
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Panel8 As Panel
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Label20 As Label
    Friend WithEvents Panel11 As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
End Class
