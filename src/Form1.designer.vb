Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents XyChartNETCtl As XYChartNet.XYChartNETCtl
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar2 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WMAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FranklinOscillatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StochasticToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelativeStrengthIndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AroonOscillatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MovingAverageConvergenceDivergenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoneyFlowIndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceRateOfChangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChaikinMoneyFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
