Partial Class Form4
    Inherits System.Windows.Forms.Form

    Friend WithEvents StochasticOscillatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelativeStrengthIndexToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AroonOscillatorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MACDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoneyFlowIndexToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceRateOfChangeToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChaikinMoneyFlowToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripComboBox2 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents ListBox7 As System.Windows.Forms.ListBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton29 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton30 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton31 As System.Windows.Forms.ToolStripButton
End Class
