Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripButton37 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton38 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton39 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton40 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip7 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton41 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton42 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton43 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton44 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton45 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip8 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton46 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton47 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton48 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownButton3 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
End Class
