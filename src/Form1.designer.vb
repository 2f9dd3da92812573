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
    Friend WithEvents BuylistStatusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewBuylistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton4 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem36 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FranklinOscillatorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StochasticOscillatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelativeStrengthIndexToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AroonOscillatorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MACDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton5 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem38 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.XyChartNETCtl = New XYChartNet.XYChartNETCtl
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ChangePeriodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.YearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.YearsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WMAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FranklinOscillatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StochasticToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RelativeStrengthIndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AroonOscillatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MovingAverageConvergenceDivergenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MoneyFlowIndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PriceRateOfChangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChaikinMoneyFlowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddToPortfolioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteFromPortfolioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditPortfolioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PortfolioStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddToWatchlistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteFromWatchlistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WatchlistStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GraphToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.TableToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewTradebookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GraphToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.TableToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.BuylistStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GraphToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.TableToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.ListBox3 = New System.Windows.Forms.ListBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar2 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.ListBox4 = New System.Windows.Forms.ListBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ListBox5 = New System.Windows.Forms.ListBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ListBox6 = New System.Windows.Forms.ListBox
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteFromTradebookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewPortfolioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewWatchlistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewTradebookToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewBuylistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenInExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.ListBox7 = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.DataGridView2 = New System.Windows.Forms.DataGridView
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton45 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDropDownButton4 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthsToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthsToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.YearToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.YearsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton
        Me.FranklinOscillatorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.StochasticOscillatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RelativeStrengthIndexToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AroonOscillatorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MACDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MoneyFlowIndexToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.PriceRateOfChangeToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ChaikinMoneyFlowToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripButton51 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton20 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.Label11 = New System.Windows.Forms.Label
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton30 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton31 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton32 = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton25 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton27 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton28 = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip5 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton33 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton34 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton35 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton36 = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip6 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton37 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton38 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton40 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton39 = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip7 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton41 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton42 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton43 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton44 = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip8 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton46 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton47 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDropDownButton5 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripButton48 = New System.Windows.Forms.ToolStripButton
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ToolStrip9 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.XyChartNETCtl1 = New XYChartNet.XYChartNETCtl
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.ToolStrip10 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripTextBox3 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton
        Me.XyChartNETCtl2 = New XYChartNet.XYChartNETCtl
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.ToolStrip11 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripTextBox4 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripButton49 = New System.Windows.Forms.ToolStripButton
        Me.XyChartNETCtl3 = New XYChartNet.XYChartNETCtl
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.ToolStrip12 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripTextBox5 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripButton50 = New System.Windows.Forms.ToolStripButton
        Me.XyChartNETCtl4 = New XYChartNet.XYChartNETCtl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker
        Me.BackgroundWorker3 = New System.ComponentModel.BackgroundWorker
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip4.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.ToolStrip5.SuspendLayout()
        Me.ToolStrip6.SuspendLayout()
        Me.ToolStrip7.SuspendLayout()
        Me.ToolStrip8.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip9.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ToolStrip10.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.ToolStrip11.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.ToolStrip12.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(12, 77)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(104, 121)
        Me.ListBox1.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.ListBox1, "Stock list")
        '
        'XyChartNETCtl
        '
        Me.XyChartNETCtl.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
        Me.XyChartNETCtl.CausesValidation = False
        Me.XyChartNETCtl.ContextMenuStrip = Me.ContextMenuStrip1
        Me.XyChartNETCtl.Location = New System.Drawing.Point(133, 12)
        Me.XyChartNETCtl.LogEvent.CTRLInstName = "XYChartNETCtl1"
        Me.XyChartNETCtl.LogEvent.FormName = "Form1"
        Me.XyChartNETCtl.Name = "XyChartNETCtl"
        Me.XyChartNETCtl.Size = New System.Drawing.Size(714, 515)
        Me.XyChartNETCtl.TabIndex = 3
        Me.XyChartNETCtl.Title.Font = New System.Drawing.Font("Arial", 8.0!)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.AddToPortfolioToolStripMenuItem, Me.DeleteFromPortfolioToolStripMenuItem, Me.EditPortfolioToolStripMenuItem, Me.PortfolioStatusToolStripMenuItem, Me.AddToWatchlistToolStripMenuItem, Me.DeleteFromWatchlistToolStripMenuItem, Me.WatchlistStatusToolStripMenuItem, Me.ViewTradebookToolStripMenuItem, Me.BuylistStatusToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(187, 224)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangePeriodToolStripMenuItem, Me.WMAToolStripMenuItem, Me.FranklinOscillatorToolStripMenuItem, Me.StochasticToolStripMenuItem, Me.RelativeStrengthIndexToolStripMenuItem, Me.AroonOscillatorToolStripMenuItem, Me.MovingAverageConvergenceDivergenceToolStripMenuItem, Me.MoneyFlowIndexToolStripMenuItem, Me.PriceRateOfChangeToolStripMenuItem, Me.ChaikinMoneyFlowToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(186, 22)
        Me.ToolStripMenuItem1.Text = "Change plot"
        '
        'ChangePeriodToolStripMenuItem
        '
        Me.ChangePeriodToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.MonthToolStripMenuItem, Me.MonthsToolStripMenuItem1, Me.MonthsToolStripMenuItem, Me.YearToolStripMenuItem, Me.YearsToolStripMenuItem})
        Me.ChangePeriodToolStripMenuItem.Name = "ChangePeriodToolStripMenuItem"
        Me.ChangePeriodToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.ChangePeriodToolStripMenuItem.Text = "Change period"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem3.Text = "Daily"
        '
        'MonthToolStripMenuItem
        '
        Me.MonthToolStripMenuItem.Name = "MonthToolStripMenuItem"
        Me.MonthToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.MonthToolStripMenuItem.Text = "Two days"
        '
        'MonthsToolStripMenuItem1
        '
        Me.MonthsToolStripMenuItem1.Name = "MonthsToolStripMenuItem1"
        Me.MonthsToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.MonthsToolStripMenuItem1.Text = "Weekly"
        '
        'MonthsToolStripMenuItem
        '
        Me.MonthsToolStripMenuItem.Name = "MonthsToolStripMenuItem"
        Me.MonthsToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.MonthsToolStripMenuItem.Text = "Bi-weekly"
        '
        'YearToolStripMenuItem
        '
        Me.YearToolStripMenuItem.Name = "YearToolStripMenuItem"
        Me.YearToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.YearToolStripMenuItem.Text = "Monthly"
        '
        'YearsToolStripMenuItem
        '
        Me.YearsToolStripMenuItem.Name = "YearsToolStripMenuItem"
        Me.YearsToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.YearsToolStripMenuItem.Text = "Intraday"
        '
        'WMAToolStripMenuItem
        '
        Me.WMAToolStripMenuItem.Name = "WMAToolStripMenuItem"
        Me.WMAToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.WMAToolStripMenuItem.Text = "WMA-EMA"
        Me.WMAToolStripMenuItem.Visible = False
        '
        'FranklinOscillatorToolStripMenuItem
        '
        Me.FranklinOscillatorToolStripMenuItem.Name = "FranklinOscillatorToolStripMenuItem"
        Me.FranklinOscillatorToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.FranklinOscillatorToolStripMenuItem.Text = "Franklin Oscillator"
        '
        'StochasticToolStripMenuItem
        '
        Me.StochasticToolStripMenuItem.Name = "StochasticToolStripMenuItem"
        Me.StochasticToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.StochasticToolStripMenuItem.Text = "Stochastic Oscillator"
        '
        'RelativeStrengthIndexToolStripMenuItem
        '
        Me.RelativeStrengthIndexToolStripMenuItem.Name = "RelativeStrengthIndexToolStripMenuItem"
        Me.RelativeStrengthIndexToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.RelativeStrengthIndexToolStripMenuItem.Text = "Relative Strength Index"
        '
        'AroonOscillatorToolStripMenuItem
        '
        Me.AroonOscillatorToolStripMenuItem.Name = "AroonOscillatorToolStripMenuItem"
        Me.AroonOscillatorToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AroonOscillatorToolStripMenuItem.Text = "Aroon Oscillator"
        '
        'MovingAverageConvergenceDivergenceToolStripMenuItem
        '
        Me.MovingAverageConvergenceDivergenceToolStripMenuItem.Name = "MovingAverageConvergenceDivergenceToolStripMenuItem"
        Me.MovingAverageConvergenceDivergenceToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.MovingAverageConvergenceDivergenceToolStripMenuItem.Text = "MACD"
        '
        'MoneyFlowIndexToolStripMenuItem
        '
        Me.MoneyFlowIndexToolStripMenuItem.Name = "MoneyFlowIndexToolStripMenuItem"
        Me.MoneyFlowIndexToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.MoneyFlowIndexToolStripMenuItem.Text = "Money Flow Index"
        '
        'PriceRateOfChangeToolStripMenuItem
        '
        Me.PriceRateOfChangeToolStripMenuItem.Name = "PriceRateOfChangeToolStripMenuItem"
        Me.PriceRateOfChangeToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.PriceRateOfChangeToolStripMenuItem.Text = "Price Rate of Change"
        '
        'ChaikinMoneyFlowToolStripMenuItem
        '
        Me.ChaikinMoneyFlowToolStripMenuItem.Name = "ChaikinMoneyFlowToolStripMenuItem"
        Me.ChaikinMoneyFlowToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.ChaikinMoneyFlowToolStripMenuItem.Text = "Chaikin Money Flow"
        '
        'AddToPortfolioToolStripMenuItem
        '
        Me.AddToPortfolioToolStripMenuItem.Name = "AddToPortfolioToolStripMenuItem"
        Me.AddToPortfolioToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.AddToPortfolioToolStripMenuItem.Text = "Add to portfolio"
        '
        'DeleteFromPortfolioToolStripMenuItem
        '
        Me.DeleteFromPortfolioToolStripMenuItem.Name = "DeleteFromPortfolioToolStripMenuItem"
        Me.DeleteFromPortfolioToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.DeleteFromPortfolioToolStripMenuItem.Text = "Delete from portfolio"
        '
        'EditPortfolioToolStripMenuItem
        '
        Me.EditPortfolioToolStripMenuItem.Name = "EditPortfolioToolStripMenuItem"
        Me.EditPortfolioToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.EditPortfolioToolStripMenuItem.Text = "Edit portfolio"
        '
        'PortfolioStatusToolStripMenuItem
        '
        Me.PortfolioStatusToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphToolStripMenuItem, Me.TableToolStripMenuItem})
        Me.PortfolioStatusToolStripMenuItem.Name = "PortfolioStatusToolStripMenuItem"
        Me.PortfolioStatusToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.PortfolioStatusToolStripMenuItem.Text = "Portfolio status"
        '
        'GraphToolStripMenuItem
        '
        Me.GraphToolStripMenuItem.Name = "GraphToolStripMenuItem"
        Me.GraphToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.GraphToolStripMenuItem.Text = "Graph"
        '
        'TableToolStripMenuItem
        '
        Me.TableToolStripMenuItem.Name = "TableToolStripMenuItem"
        Me.TableToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.TableToolStripMenuItem.Text = "Table"
        '
        'AddToWatchlistToolStripMenuItem
        '
        Me.AddToWatchlistToolStripMenuItem.Name = "AddToWatchlistToolStripMenuItem"
        Me.AddToWatchlistToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.AddToWatchlistToolStripMenuItem.Text = "Add to watchlist"
        '
        'DeleteFromWatchlistToolStripMenuItem
        '
        Me.DeleteFromWatchlistToolStripMenuItem.Name = "DeleteFromWatchlistToolStripMenuItem"
        Me.DeleteFromWatchlistToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.DeleteFromWatchlistToolStripMenuItem.Text = "Delete from watchlist"
        '
        'WatchlistStatusToolStripMenuItem
        '
        Me.WatchlistStatusToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphToolStripMenuItem1, Me.TableToolStripMenuItem1})
        Me.WatchlistStatusToolStripMenuItem.Name = "WatchlistStatusToolStripMenuItem"
        Me.WatchlistStatusToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.WatchlistStatusToolStripMenuItem.Text = "Watchlist status"
        '
        'GraphToolStripMenuItem1
        '
        Me.GraphToolStripMenuItem1.Name = "GraphToolStripMenuItem1"
        Me.GraphToolStripMenuItem1.Size = New System.Drawing.Size(106, 22)
        Me.GraphToolStripMenuItem1.Text = "Graph"
        '
        'TableToolStripMenuItem1
        '
        Me.TableToolStripMenuItem1.Name = "TableToolStripMenuItem1"
        Me.TableToolStripMenuItem1.Size = New System.Drawing.Size(106, 22)
        Me.TableToolStripMenuItem1.Text = "Table"
        '
        'ViewTradebookToolStripMenuItem
        '
        Me.ViewTradebookToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphToolStripMenuItem2, Me.TableToolStripMenuItem2})
        Me.ViewTradebookToolStripMenuItem.Name = "ViewTradebookToolStripMenuItem"
        Me.ViewTradebookToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.ViewTradebookToolStripMenuItem.Text = "Tradebook status"
        '
        'GraphToolStripMenuItem2
        '
        Me.GraphToolStripMenuItem2.Name = "GraphToolStripMenuItem2"
        Me.GraphToolStripMenuItem2.Size = New System.Drawing.Size(106, 22)
        Me.GraphToolStripMenuItem2.Text = "Graph"
        '
        'TableToolStripMenuItem2
        '
        Me.TableToolStripMenuItem2.Name = "TableToolStripMenuItem2"
        Me.TableToolStripMenuItem2.Size = New System.Drawing.Size(106, 22)
        Me.TableToolStripMenuItem2.Text = "Table"
        '
        'BuylistStatusToolStripMenuItem
        '
        Me.BuylistStatusToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GraphToolStripMenuItem3, Me.TableToolStripMenuItem3})
        Me.BuylistStatusToolStripMenuItem.Name = "BuylistStatusToolStripMenuItem"
        Me.BuylistStatusToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.BuylistStatusToolStripMenuItem.Text = "Buylist status"
        '
        'GraphToolStripMenuItem3
        '
        Me.GraphToolStripMenuItem3.Name = "GraphToolStripMenuItem3"
        Me.GraphToolStripMenuItem3.Size = New System.Drawing.Size(106, 22)
        Me.GraphToolStripMenuItem3.Text = "Graph"
        '
        'TableToolStripMenuItem3
        '
        Me.TableToolStripMenuItem3.Name = "TableToolStripMenuItem3"
        Me.TableToolStripMenuItem3.Size = New System.Drawing.Size(106, 22)
        Me.TableToolStripMenuItem3.Text = "Table"
        '
        'ListBox2
        '
        Me.ListBox2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(12, 210)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(104, 160)
        Me.ListBox2.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.ListBox2, "Buy list")
        '
        'ListBox3
        '
        Me.ListBox3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.Location = New System.Drawing.Point(12, 376)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(104, 160)
        Me.ListBox3.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ListBox3, "Sell list")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1, Me.ToolStripProgressBar2, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 541)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(859, 22)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
        Me.ToolStripProgressBar1.Step = 1
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(200, 17)
        Me.ToolStripStatusLabel1.Text = " "
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar2
        '
        Me.ToolStripProgressBar2.Name = "ToolStripProgressBar2"
        Me.ToolStripProgressBar2.Size = New System.Drawing.Size(190, 16)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'ListBox4
        '
        Me.ListBox4.FormattingEnabled = True
        Me.ListBox4.Location = New System.Drawing.Point(12, 12)
        Me.ListBox4.Name = "ListBox4"
        Me.ListBox4.Size = New System.Drawing.Size(104, 56)
        Me.ListBox4.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.ListBox4, "Database")
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(12, 72)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(104, 21)
        Me.ComboBox1.TabIndex = 59
        Me.ToolTip1.SetToolTip(Me.ComboBox1, "Stock exchange")
        '
        'ListBox5
        '
        Me.ListBox5.FormattingEnabled = True
        Me.ListBox5.Location = New System.Drawing.Point(12, 77)
        Me.ListBox5.Name = "ListBox5"
        Me.ListBox5.Size = New System.Drawing.Size(104, 121)
        Me.ListBox5.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.ListBox5, "Portfolio")
        '
        'Timer1
        '
        Me.Timer1.Interval = 30000
        '
        'ListBox6
        '
        Me.ListBox6.FormattingEnabled = True
        Me.ListBox6.Location = New System.Drawing.Point(12, 210)
        Me.ListBox6.Name = "ListBox6"
        Me.ListBox6.Size = New System.Drawing.Size(104, 329)
        Me.ListBox6.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.ListBox6, "Watchlist")
        '
        'Timer2
        '
        Me.Timer2.Interval = 30000
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip2
        Me.DataGridView1.Location = New System.Drawing.Point(133, 12)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.RowHeadersWidth = 25
        Me.DataGridView1.Size = New System.Drawing.Size(714, 515)
        Me.DataGridView1.TabIndex = 22
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowGraphToolStripMenuItem, Me.DeleteFromTradebookToolStripMenuItem, Me.ViewPortfolioToolStripMenuItem, Me.ViewWatchlistToolStripMenuItem, Me.ViewTradebookToolStripMenuItem1, Me.ViewBuylistToolStripMenuItem, Me.OpenInExcelToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(161, 158)
        '
        'ShowGraphToolStripMenuItem
        '
        Me.ShowGraphToolStripMenuItem.Name = "ShowGraphToolStripMenuItem"
        Me.ShowGraphToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ShowGraphToolStripMenuItem.Text = "Show graph"
        '
        'DeleteFromTradebookToolStripMenuItem
        '
        Me.DeleteFromTradebookToolStripMenuItem.Enabled = False
        Me.DeleteFromTradebookToolStripMenuItem.Name = "DeleteFromTradebookToolStripMenuItem"
        Me.DeleteFromTradebookToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.DeleteFromTradebookToolStripMenuItem.Text = "Delete this stock"
        '
        'ViewPortfolioToolStripMenuItem
        '
        Me.ViewPortfolioToolStripMenuItem.Name = "ViewPortfolioToolStripMenuItem"
        Me.ViewPortfolioToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ViewPortfolioToolStripMenuItem.Text = "View portfolio"
        '
        'ViewWatchlistToolStripMenuItem
        '
        Me.ViewWatchlistToolStripMenuItem.Name = "ViewWatchlistToolStripMenuItem"
        Me.ViewWatchlistToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ViewWatchlistToolStripMenuItem.Text = "View watchlist"
        '
        'ViewTradebookToolStripMenuItem1
        '
        Me.ViewTradebookToolStripMenuItem1.Name = "ViewTradebookToolStripMenuItem1"
        Me.ViewTradebookToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.ViewTradebookToolStripMenuItem1.Text = "View tradebook"
        '
        'ViewBuylistToolStripMenuItem
        '
        Me.ViewBuylistToolStripMenuItem.Name = "ViewBuylistToolStripMenuItem"
        Me.ViewBuylistToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ViewBuylistToolStripMenuItem.Text = "View buylist"
        '
        'OpenInExcelToolStripMenuItem
        '
        Me.OpenInExcelToolStripMenuItem.Enabled = False
        Me.OpenInExcelToolStripMenuItem.Name = "OpenInExcelToolStripMenuItem"
        Me.OpenInExcelToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.OpenInExcelToolStripMenuItem.Text = "Open in Excel"
        '
        'Timer3
        '
        Me.Timer3.Interval = 30000
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(729, 478)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(80, 17)
        Me.HScrollBar1.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.HScrollBar1, "Move scroll button of mouse")
        Me.HScrollBar1.Value = 75
        '
        'ListBox7
        '
        Me.ListBox7.FormattingEnabled = True
        Me.ListBox7.Location = New System.Drawing.Point(12, 345)
        Me.ListBox7.Name = "ListBox7"
        Me.ListBox7.Size = New System.Drawing.Size(104, 95)
        Me.ListBox7.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.ListBox7, "Trade book")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = " l1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = " l2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label3.Location = New System.Drawing.Point(795, 107)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Label2)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label5)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label7)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(782, 240)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(52, 148)
        Me.FlowLayoutPanel1.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1, 13)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(10, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = " "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1, 26)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(10, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = " "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(1, 39)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(10, 13)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = " "
        '
        'Timer4
        '
        Me.Timer4.Interval = 300000
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.Label1)
        Me.FlowLayoutPanel2.Controls.Add(Me.Label6)
        Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(724, 240)
        Me.FlowLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(58, 148)
        Me.FlowLayoutPanel2.TabIndex = 27
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(0, 13)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(10, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = " "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(2, 152)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 13)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Label8"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(2, 329)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Label9"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(2, 460)
        Me.Label10.Margin = New System.Windows.Forms.Padding(0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Label10"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(721, 192)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(59, 13)
        Me.LinkLabel1.TabIndex = 32
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "LinkLabel1"
        '
        'Timer5
        '
        Me.Timer5.Interval = 30000
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.SplitContainer1.Location = New System.Drawing.Point(143, 47)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(384, 196)
        Me.SplitContainer1.SplitterDistance = 97
        Me.SplitContainer1.SplitterIncrement = 2
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 33
        '
        'DataGridView2
        '
        Me.DataGridView2.BackgroundColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DataGridView2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView2.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.Size = New System.Drawing.Size(384, 97)
        Me.DataGridView2.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ToolStrip1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer2.Size = New System.Drawing.Size(384, 96)
        Me.SplitContainer2.SplitterDistance = 25
        Me.SplitContainer2.SplitterWidth = 2
        Me.SplitContainer2.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripComboBox1, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator8, Me.ToolStripComboBox2, Me.ToolStripButton23, Me.ToolStripSeparator1, Me.ToolStripButton5, Me.ToolStripButton45, Me.ToolStripButton6, Me.ToolStripDropDownButton4, Me.ToolStripSeparator2, Me.ToolStripButton8, Me.ToolStripButton9})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(384, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Font = New System.Drawing.Font("Wingdings 3", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "~"
        Me.ToolStripButton1.ToolTipText = "Click to go back"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        Me.ToolStripButton2.ToolTipText = "Click to go forward"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(121, 23)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Reload this page"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Stop loading this page"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBox2
        '
        Me.ToolStripComboBox2.MaxDropDownItems = 12
        Me.ToolStripComboBox2.Name = "ToolStripComboBox2"
        Me.ToolStripComboBox2.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton23.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton23.Name = "ToolStripButton23"
        Me.ToolStripButton23.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton23.Text = "Setup RSS feed"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 32)
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton5.Text = "Open Lorverio.example"
        '
        'ToolStripButton45
        '
        Me.ToolStripButton45.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton45.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton45.Name = "ToolStripButton45"
        Me.ToolStripButton45.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton45.Text = "Open market data website"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton6.Text = "LorveRio Facebook page"
        '
        'ToolStripDropDownButton4
        '
        Me.ToolStripDropDownButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem42, Me.ToolStripMenuItem21, Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem34, Me.ToolStripMenuItem35, Me.ToolStripMenuItem36, Me.ToolStripMenuItem37})
        Me.ToolStripDropDownButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton4.Name = "ToolStripDropDownButton4"
        Me.ToolStripDropDownButton4.Size = New System.Drawing.Size(29, 20)
        Me.ToolStripDropDownButton4.Text = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton4.ToolTipText = "Help"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem42.Text = "LorveRio Tutorial"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem21.Text = "LorveRio support page"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem22.Text = "Basics of technical analysis"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26, Me.ToolStripMenuItem27, Me.ToolStripMenuItem28, Me.ToolStripMenuItem29, Me.ToolStripMenuItem30, Me.ToolStripMenuItem31, Me.ToolStripMenuItem32, Me.ToolStripMenuItem33})
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem23.Text = "Technical analysis tools"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem24.Text = "Simple Moving Average (SMA)"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem25.Text = "Exponential Moving Average (EMA)"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem26.Text = "Franklin Oscillator"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem27.Text = "Stochastic Oscillator"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem28.Text = "Relative Strength Index (RSI)"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem29.Text = "Aroon Oscillator"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem30.Text = "MACD"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem31.Text = "Money Flow Index (MFI)"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem32.Text = "Price Rate of Change (ROC)"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem33.Text = "Chaikin Money Flow"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem34.Text = "Basics of Stocks trading"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem35.Text = "Basics of Futures trading"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem36.Text = "Basics of Options trading"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(228, 22)
        Me.ToolStripMenuItem37.Text = "Basics of Commodity trading"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 32)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton8.Text = "View chart"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton9.Text = "View portfolio"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(384, 69)
        Me.WebBrowser1.TabIndex = 0
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel2.Location = New System.Drawing.Point(721, 223)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(96, 13)
        Me.LinkLabel2.TabIndex = 34
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "News headlines"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Location = New System.Drawing.Point(133, 12)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(714, 23)
        Me.Panel1.TabIndex = 35
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.ToolStripButton10, Me.ToolStripButton12, Me.ToolStripButton11, Me.ToolStripButton13, Me.ToolStripSeparator4, Me.ToolStripButton15, Me.ToolStripButton14, Me.ToolStripSeparator7, Me.ToolStripDropDownButton1, Me.ToolStripDropDownButton2, Me.ToolStripButton51, Me.ToolStripSeparator9, Me.ToolStripTextBox1, Me.ToolStripButton22, Me.ToolStripSeparator6, Me.ToolStripButton18, Me.ToolStripButton19, Me.ToolStripSeparator5, Me.ToolStripButton20, Me.ToolStripButton21, Me.ToolStripButton16, Me.ToolStripDropDownButton3})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip2.Size = New System.Drawing.Size(714, 25)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton10.Text = "License information"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton12.Text = "Set default stocklist"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton11.Text = "Set default index"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton13.Text = "Select country"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton15.Text = "Start stock screener"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton14.Text = "Stop stock screener"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.MonthToolStripMenuItem1, Me.MonthsToolStripMenuItem2, Me.MonthsToolStripMenuItem3, Me.YearToolStripMenuItem1, Me.YearsToolStripMenuItem1})
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton1.Text = "Change time period"
        Me.ToolStripDropDownButton1.ToolTipText = "Change time period [Shortcut: move scroll button]"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(125, 22)
        Me.ToolStripMenuItem2.Text = "Daily"
        '
        'MonthToolStripMenuItem1
        '
        Me.MonthToolStripMenuItem1.Name = "MonthToolStripMenuItem1"
        Me.MonthToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.MonthToolStripMenuItem1.Text = "Two days"
        '
        'MonthsToolStripMenuItem2
        '
        Me.MonthsToolStripMenuItem2.Name = "MonthsToolStripMenuItem2"
        Me.MonthsToolStripMenuItem2.Size = New System.Drawing.Size(125, 22)
        Me.MonthsToolStripMenuItem2.Text = "Weekly"
        '
        'MonthsToolStripMenuItem3
        '
        Me.MonthsToolStripMenuItem3.Name = "MonthsToolStripMenuItem3"
        Me.MonthsToolStripMenuItem3.Size = New System.Drawing.Size(125, 22)
        Me.MonthsToolStripMenuItem3.Text = "Bi-weekly"
        '
        'YearToolStripMenuItem1
        '
        Me.YearToolStripMenuItem1.Name = "YearToolStripMenuItem1"
        Me.YearToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.YearToolStripMenuItem1.Text = "Monthly"
        '
        'YearsToolStripMenuItem1
        '
        Me.YearsToolStripMenuItem1.Name = "YearsToolStripMenuItem1"
        Me.YearsToolStripMenuItem1.Size = New System.Drawing.Size(125, 22)
        Me.YearsToolStripMenuItem1.Text = "Intraday"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FranklinOscillatorToolStripMenuItem1, Me.StochasticOscillatorToolStripMenuItem, Me.RelativeStrengthIndexToolStripMenuItem1, Me.AroonOscillatorToolStripMenuItem1, Me.MACDToolStripMenuItem, Me.MoneyFlowIndexToolStripMenuItem1, Me.PriceRateOfChangeToolStripMenuItem1, Me.ChaikinMoneyFlowToolStripMenuItem1})
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Margin = New System.Windows.Forms.Padding(0, 1, 4, 2)
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton2.Text = "Select indicator [Shortcut: double click on plot]"
        '
        'FranklinOscillatorToolStripMenuItem1
        '
        Me.FranklinOscillatorToolStripMenuItem1.Name = "FranklinOscillatorToolStripMenuItem1"
        Me.FranklinOscillatorToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.FranklinOscillatorToolStripMenuItem1.Text = "Franklin Oscillator"
        '
        'StochasticOscillatorToolStripMenuItem
        '
        Me.StochasticOscillatorToolStripMenuItem.Name = "StochasticOscillatorToolStripMenuItem"
        Me.StochasticOscillatorToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.StochasticOscillatorToolStripMenuItem.Text = "Stochastic Oscillator"
        '
        'RelativeStrengthIndexToolStripMenuItem1
        '
        Me.RelativeStrengthIndexToolStripMenuItem1.Name = "RelativeStrengthIndexToolStripMenuItem1"
        Me.RelativeStrengthIndexToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.RelativeStrengthIndexToolStripMenuItem1.Text = "Relative Strength Index"
        '
        'AroonOscillatorToolStripMenuItem1
        '
        Me.AroonOscillatorToolStripMenuItem1.Name = "AroonOscillatorToolStripMenuItem1"
        Me.AroonOscillatorToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.AroonOscillatorToolStripMenuItem1.Text = "Aroon Oscillator"
        '
        'MACDToolStripMenuItem
        '
        Me.MACDToolStripMenuItem.Name = "MACDToolStripMenuItem"
        Me.MACDToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.MACDToolStripMenuItem.Text = "MACD"
        '
        'MoneyFlowIndexToolStripMenuItem1
        '
        Me.MoneyFlowIndexToolStripMenuItem1.Name = "MoneyFlowIndexToolStripMenuItem1"
        Me.MoneyFlowIndexToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.MoneyFlowIndexToolStripMenuItem1.Text = "Money Flow Index"
        '
        'PriceRateOfChangeToolStripMenuItem1
        '
        Me.PriceRateOfChangeToolStripMenuItem1.Name = "PriceRateOfChangeToolStripMenuItem1"
        Me.PriceRateOfChangeToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.PriceRateOfChangeToolStripMenuItem1.Text = "Price Rate of Change"
        '
        'ChaikinMoneyFlowToolStripMenuItem1
        '
        Me.ChaikinMoneyFlowToolStripMenuItem1.Name = "ChaikinMoneyFlowToolStripMenuItem1"
        Me.ChaikinMoneyFlowToolStripMenuItem1.Size = New System.Drawing.Size(194, 22)
        Me.ChaikinMoneyFlowToolStripMenuItem1.Text = "Chaikin Money Flow"
        '
        'ToolStripButton51
        '
        Me.ToolStripButton51.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton51.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton51.Name = "ToolStripButton51"
        Me.ToolStripButton51.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton51.Text = "ToolStripButton51"
        Me.ToolStripButton51.ToolTipText = "Refresh"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ToolStripTextBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ToolStripTextBox1.Margin = New System.Windows.Forms.Padding(8, 0, 1, 0)
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(175, 25)
        Me.ToolStripTextBox1.ToolTipText = "Type in the name of the stock to search"
        '
        'ToolStripButton22
        '
        Me.ToolStripButton22.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton22.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton22.Margin = New System.Windows.Forms.Padding(3, 1, 0, 2)
        Me.ToolStripButton22.Name = "ToolStripButton22"
        Me.ToolStripButton22.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton22.Text = "Search"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton16.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton16.Name = "ToolStripButton16"
        Me.ToolStripButton16.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton16.Text = "LorveRio Facebook page"
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton19.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton19.Name = "ToolStripButton19"
        Me.ToolStripButton19.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton19.Text = "Setup news feed channel"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton18.Name = "ToolStripButton18"
        Me.ToolStripButton18.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton18.Text = "News headlines"
        '
        'ToolStripButton20
        '
        Me.ToolStripButton20.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton20.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton20.Name = "ToolStripButton20"
        Me.ToolStripButton20.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton20.Text = "Open LorveRio website"
        '
        'ToolStripButton21
        '
        Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton21.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton21.Name = "ToolStripButton21"
        Me.ToolStripButton21.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton21.Text = "Open market data website"
        '
        'ToolStripDropDownButton3
        '
        Me.ToolStripDropDownButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem41, Me.ToolStripMenuItem4, Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem17, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20, Me.ToolStripMenuItem18, Me.ToolStripMenuItem5})
        Me.ToolStripDropDownButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton3.Name = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton3.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton3.Text = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton3.ToolTipText = "Help"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem41.Text = "LorveRio Tutorial"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem4.Text = "LorveRio support page"
        '
        'ExplainBuyStopLossAndHoldValuesToolStripMenuItem
        '
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Name = "ExplainBuyStopLossAndHoldValuesToolStripMenuItem"
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Size = New System.Drawing.Size(233, 22)
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Text = "Explain buy stop loss and hold"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem6.Text = "Technical analysis tools"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem7.Text = "Simple Moving Average (SMA)"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem8.Text = "Exponential Moving Average (EMA)"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem9.Text = "Franklin Oscillator"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem10.Text = "Stochastic Oscillator"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem11.Text = "Relative Strength Index (RSI)"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem12.Text = "Aroon Oscillator"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem13.Text = "MACD"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem14.Text = "Money Flow Index (MFI)"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem15.Text = "Price Rate of Change (ROC)"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem16.Text = "Chaikin Money Flow"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem17.Text = "Basics of Stocks trading"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem19.Text = "Basics of Options trading"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem20.Text = "Basics of Commodity trading"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem18.Text = "Basics of Futures trading"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(233, 22)
        Me.ToolStripMenuItem5.Text = "Basics of technical analysis"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(2, 47)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(45, 13)
        Me.Label11.TabIndex = 36
        Me.Label11.Text = "Label11"
        '
        'Timer6
        '
        Me.Timer6.Interval = 500000
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel3.Location = New System.Drawing.Point(721, 208)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(69, 13)
        Me.LinkLabel3.TabIndex = 37
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "Stock filter"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(814, 141)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(45, 13)
        Me.Label12.TabIndex = 40
        Me.Label12.Text = "Label12"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(814, 279)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 13)
        Me.Label13.TabIndex = 41
        Me.Label13.Text = "Label13"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(814, 439)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(45, 13)
        Me.Label14.TabIndex = 42
        Me.Label14.Text = "Label14"
        '
        'Timer7
        '
        Me.Timer7.Interval = 600000
        '
        'ToolStrip4
        '
        Me.ToolStrip4.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip4.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton29, Me.ToolStripButton30, Me.ToolStripButton31, Me.ToolStripButton32})
        Me.ToolStrip4.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip4.Location = New System.Drawing.Point(682, 47)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStrip4.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip4.TabIndex = 49
        Me.ToolStrip4.Text = "ToolStrip4"
        '
        'ToolStripButton29
        '
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton29.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton29.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.ToolStripButton29.Name = "ToolStripButton29"
        Me.ToolStripButton29.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton29.Text = "Add to watchlist"
        '
        'ToolStripButton30
        '
        Me.ToolStripButton30.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton30.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton30.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton30.Name = "ToolStripButton30"
        Me.ToolStripButton30.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton30.Text = "Delete watchlist"
        '
        'ToolStripButton31
        '
        Me.ToolStripButton31.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton31.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton31.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton31.Name = "ToolStripButton31"
        Me.ToolStripButton31.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton31.Text = "View/Edit watchlist"
        '
        'ToolStripButton32
        '
        Me.ToolStripButton32.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton32.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton32.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton32.Name = "ToolStripButton32"
        Me.ToolStripButton32.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton32.Text = "Watchlist status chart"
        '
        'ToolStrip3
        '
        Me.ToolStrip3.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton25, Me.ToolStripButton26, Me.ToolStripButton27, Me.ToolStripButton28})
        Me.ToolStrip3.Location = New System.Drawing.Point(682, 77)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip3.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip3.Size = New System.Drawing.Size(103, 25)
        Me.ToolStrip3.TabIndex = 50
        Me.ToolStrip3.Text = "ToolStrip3"
        '
        'ToolStripButton25
        '
        Me.ToolStripButton25.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripButton25.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton25.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton25.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.ToolStripButton25.Name = "ToolStripButton25"
        Me.ToolStripButton25.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton25.Text = "Add to portfolio"
        '
        'ToolStripButton26
        '
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton26.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton26.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton26.Name = "ToolStripButton26"
        Me.ToolStripButton26.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton26.Text = "Delete portfolio"
        '
        'ToolStripButton27
        '
        Me.ToolStripButton27.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton27.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton27.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton27.Name = "ToolStripButton27"
        Me.ToolStripButton27.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton27.Text = "View/Edit portfolio"
        '
        'ToolStripButton28
        '
        Me.ToolStripButton28.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton28.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton28.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton28.Name = "ToolStripButton28"
        Me.ToolStripButton28.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton28.Text = "Portfolio status chart"
        '
        'ToolStrip5
        '
        Me.ToolStrip5.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip5.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip5.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton33, Me.ToolStripButton34, Me.ToolStripButton35, Me.ToolStripButton36})
        Me.ToolStrip5.Location = New System.Drawing.Point(682, 107)
        Me.ToolStrip5.Name = "ToolStrip5"
        Me.ToolStrip5.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip5.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip5.TabIndex = 51
        Me.ToolStrip5.Text = "ToolStrip5"
        '
        'ToolStripButton33
        '
        Me.ToolStripButton33.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton33.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton33.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.ToolStripButton33.Name = "ToolStripButton33"
        Me.ToolStripButton33.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton33.Text = "Add to tradebook"
        '
        'ToolStripButton34
        '
        Me.ToolStripButton34.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton34.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton34.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton34.Name = "ToolStripButton34"
        Me.ToolStripButton34.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton34.Text = "Delete tradebook"
        '
        'ToolStripButton35
        '
        Me.ToolStripButton35.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton35.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton35.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton35.Name = "ToolStripButton35"
        Me.ToolStripButton35.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton35.Text = "View/Edit tradebook"
        '
        'ToolStripButton36
        '
        Me.ToolStripButton36.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton36.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton36.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton36.Name = "ToolStripButton36"
        Me.ToolStripButton36.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton36.Text = "Tradebook status chart"
        '
        'ToolStrip6
        '
        Me.ToolStrip6.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip6.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip6.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton37, Me.ToolStripButton38, Me.ToolStripButton40, Me.ToolStripButton39})
        Me.ToolStrip6.Location = New System.Drawing.Point(547, 77)
        Me.ToolStrip6.Name = "ToolStrip6"
        Me.ToolStrip6.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip6.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip6.TabIndex = 52
        Me.ToolStrip6.Text = "ToolStrip6"
        '
        'ToolStripButton37
        '
        Me.ToolStripButton37.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton37.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton37.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.ToolStripButton37.Name = "ToolStripButton37"
        Me.ToolStripButton37.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton37.Text = "Search/Add to stocklist"
        '
        'ToolStripButton38
        '
        Me.ToolStripButton38.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton38.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton38.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton38.Name = "ToolStripButton38"
        Me.ToolStripButton38.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton38.Text = "Delete from stocklist"
        '
        'ToolStripButton40
        '
        Me.ToolStripButton40.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton40.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton40.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton40.Name = "ToolStripButton40"
        Me.ToolStripButton40.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton40.Text = "Data table"
        '
        'ToolStripButton39
        '
        Me.ToolStripButton39.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton39.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton39.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton39.Name = "ToolStripButton39"
        Me.ToolStripButton39.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton39.Text = "Multiple charts"
        '
        'ToolStrip7
        '
        Me.ToolStrip7.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip7.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip7.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip7.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton41, Me.ToolStripButton42, Me.ToolStripButton43, Me.ToolStripButton44})
        Me.ToolStrip7.Location = New System.Drawing.Point(547, 107)
        Me.ToolStrip7.Name = "ToolStrip7"
        Me.ToolStrip7.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip7.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip7.TabIndex = 53
        Me.ToolStrip7.Text = "ToolStrip7"
        '
        'ToolStripButton41
        '
        Me.ToolStripButton41.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton41.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton41.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.ToolStripButton41.Name = "ToolStripButton41"
        Me.ToolStripButton41.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton41.Text = "Add to buylist"
        '
        'ToolStripButton42
        '
        Me.ToolStripButton42.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton42.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton42.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton42.Name = "ToolStripButton42"
        Me.ToolStripButton42.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton42.Text = "Delete buylist"
        '
        'ToolStripButton43
        '
        Me.ToolStripButton43.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton43.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton43.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton43.Name = "ToolStripButton43"
        Me.ToolStripButton43.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton43.Text = "View buylist table"
        '
        'ToolStripButton44
        '
        Me.ToolStripButton44.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton44.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton44.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton44.Name = "ToolStripButton44"
        Me.ToolStripButton44.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton44.Text = "View buylist chart"
        '
        'ToolStrip8
        '
        Me.ToolStrip8.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip8.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip8.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip8.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton46, Me.ToolStripButton47, Me.ToolStripDropDownButton5, Me.ToolStripButton48})
        Me.ToolStrip8.Location = New System.Drawing.Point(547, 47)
        Me.ToolStrip8.Name = "ToolStrip8"
        Me.ToolStrip8.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip8.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip8.TabIndex = 54
        Me.ToolStrip8.Text = "ToolStrip8"
        '
        'ToolStripButton46
        '
        Me.ToolStripButton46.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton46.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton46.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ToolStripButton46.Name = "ToolStripButton46"
        Me.ToolStripButton46.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton46.Text = "Add database"
        '
        'ToolStripButton47
        '
        Me.ToolStripButton47.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton47.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton47.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton47.Name = "ToolStripButton47"
        Me.ToolStripButton47.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton47.Text = "Delete from database"
        '
        'ToolStripDropDownButton5
        '
        Me.ToolStripDropDownButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem39, Me.ToolStripMenuItem38, Me.ToolStripMenuItem40})
        Me.ToolStripDropDownButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton5.Name = "ToolStripDropDownButton5"
        Me.ToolStripDropDownButton5.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton5.Text = "Download data"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(252, 22)
        Me.ToolStripMenuItem39.Text = "Metastock Datalink (All markets)"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(252, 22)
        Me.ToolStripMenuItem38.Text = "Quotedata (All markets)"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(252, 22)
        Me.ToolStripMenuItem40.Text = "How to download data? (Tutorial)"
        '
        'ToolStripButton48
        '
        Me.ToolStripButton48.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton48.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton48.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButton48.Name = "ToolStripButton48"
        Me.ToolStripButton48.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton48.Text = "License information"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel4.Location = New System.Drawing.Point(720, 175)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(90, 13)
        Me.LinkLabel4.TabIndex = 55
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "Multiple charts"
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.Location = New System.Drawing.Point(721, 395)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(91, 13)
        Me.LinkLabel5.TabIndex = 60
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "LorveRio Tutorial"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Location = New System.Drawing.Point(143, 254)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer4)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer3.Size = New System.Drawing.Size(473, 262)
        Me.SplitContainer3.SplitterDistance = 140
        Me.SplitContainer3.TabIndex = 56
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer4.Panel1.Controls.Add(Me.XyChartNETCtl1)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer4.Panel2.Controls.Add(Me.XyChartNETCtl2)
        Me.SplitContainer4.Size = New System.Drawing.Size(473, 140)
        Me.SplitContainer4.SplitterDistance = 240
        Me.SplitContainer4.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ToolStrip9)
        Me.Panel2.Location = New System.Drawing.Point(32, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(208, 25)
        Me.Panel2.TabIndex = 2
        '
        'ToolStrip9
        '
        Me.ToolStrip9.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip9.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip9.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator10, Me.ToolStripTextBox2, Me.ToolStripButton7})
        Me.ToolStrip9.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip9.Name = "ToolStrip9"
        Me.ToolStrip9.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip9.Size = New System.Drawing.Size(208, 25)
        Me.ToolStrip9.TabIndex = 1
        Me.ToolStrip9.Text = "ToolStrip9"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ToolStripTextBox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripTextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ToolStripTextBox2.Margin = New System.Windows.Forms.Padding(3, 0, 1, 0)
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(100, 25)
        Me.ToolStripTextBox2.ToolTipText = "Type name of stock to plot"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButton7.Text = "Plot expanded chart"
        '
        'XyChartNETCtl1
        '
        Me.XyChartNETCtl1.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
        Me.XyChartNETCtl1.CausesValidation = False
        Me.XyChartNETCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XyChartNETCtl1.Location = New System.Drawing.Point(0, 0)
        Me.XyChartNETCtl1.Name = "XyChartNETCtl1"
        Me.XyChartNETCtl1.Size = New System.Drawing.Size(240, 140)
        Me.XyChartNETCtl1.TabIndex = 0
        Me.XyChartNETCtl1.Title.Font = New System.Drawing.Font("Arial", 8.0!)
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ToolStrip10)
        Me.Panel3.Location = New System.Drawing.Point(31, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(211, 25)
        Me.Panel3.TabIndex = 1
        '
        'ToolStrip10
        '
        Me.ToolStrip10.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip10.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip10.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator11, Me.ToolStripTextBox3, Me.ToolStripButton17})
        Me.ToolStrip10.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip10.Name = "ToolStrip10"
        Me.ToolStrip10.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip10.Size = New System.Drawing.Size(211, 25)
        Me.ToolStrip10.TabIndex = 0
        Me.ToolStrip10.Text = "ToolStrip10"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox3
        '
        Me.ToolStripTextBox3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ToolStripTextBox3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripTextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ToolStripTextBox3.Margin = New System.Windows.Forms.Padding(3, 0, 1, 0)
        Me.ToolStripTextBox3.Name = "ToolStripTextBox3"
        Me.ToolStripTextBox3.Size = New System.Drawing.Size(100, 25)
        Me.ToolStripTextBox3.ToolTipText = "Type name of stock to plot"
        '
        'ToolStripButton17
        '
        Me.ToolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton17.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton17.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.ToolStripButton17.Name = "ToolStripButton17"
        Me.ToolStripButton17.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButton17.Text = "Plot expanded chart"
        '
        'XyChartNETCtl2
        '
        Me.XyChartNETCtl2.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
        Me.XyChartNETCtl2.CausesValidation = False
        Me.XyChartNETCtl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XyChartNETCtl2.Location = New System.Drawing.Point(0, 0)
        Me.XyChartNETCtl2.Name = "XyChartNETCtl2"
        Me.XyChartNETCtl2.Size = New System.Drawing.Size(229, 140)
        Me.XyChartNETCtl2.TabIndex = 0
        Me.XyChartNETCtl2.Title.Font = New System.Drawing.Font("Arial", 8.0!)
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.Panel4)
        Me.SplitContainer5.Panel1.Controls.Add(Me.XyChartNETCtl3)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.Panel5)
        Me.SplitContainer5.Panel2.Controls.Add(Me.XyChartNETCtl4)
        Me.SplitContainer5.Size = New System.Drawing.Size(473, 118)
        Me.SplitContainer5.SplitterDistance = 240
        Me.SplitContainer5.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ToolStrip11)
        Me.Panel4.Location = New System.Drawing.Point(32, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(208, 25)
        Me.Panel4.TabIndex = 3
        '
        'ToolStrip11
        '
        Me.ToolStrip11.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip11.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip11.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator12, Me.ToolStripTextBox4, Me.ToolStripButton49})
        Me.ToolStrip11.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip11.Name = "ToolStrip11"
        Me.ToolStrip11.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip11.Size = New System.Drawing.Size(208, 25)
        Me.ToolStrip11.TabIndex = 1
        Me.ToolStrip11.Text = "ToolStrip11"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox4
        '
        Me.ToolStripTextBox4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ToolStripTextBox4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripTextBox4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ToolStripTextBox4.Margin = New System.Windows.Forms.Padding(3, 0, 1, 0)
        Me.ToolStripTextBox4.Name = "ToolStripTextBox4"
        Me.ToolStripTextBox4.Size = New System.Drawing.Size(100, 25)
        Me.ToolStripTextBox4.ToolTipText = "Type name of stock to plot"
        '
        'ToolStripButton49
        '
        Me.ToolStripButton49.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton49.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton49.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.ToolStripButton49.Name = "ToolStripButton49"
        Me.ToolStripButton49.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButton49.Text = "Plot expanded chart"
        '
        'XyChartNETCtl3
        '
        Me.XyChartNETCtl3.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
        Me.XyChartNETCtl3.CausesValidation = False
        Me.XyChartNETCtl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XyChartNETCtl3.Location = New System.Drawing.Point(0, 0)
        Me.XyChartNETCtl3.Name = "XyChartNETCtl3"
        Me.XyChartNETCtl3.Size = New System.Drawing.Size(240, 118)
        Me.XyChartNETCtl3.TabIndex = 0
        Me.XyChartNETCtl3.Title.Font = New System.Drawing.Font("Arial", 8.0!)
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ToolStrip12)
        Me.Panel5.Location = New System.Drawing.Point(31, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(211, 25)
        Me.Panel5.TabIndex = 2
        '
        'ToolStrip12
        '
        Me.ToolStrip12.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip12.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip12.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator13, Me.ToolStripTextBox5, Me.ToolStripButton50})
        Me.ToolStrip12.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip12.Name = "ToolStrip12"
        Me.ToolStrip12.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip12.Size = New System.Drawing.Size(211, 25)
        Me.ToolStrip12.TabIndex = 0
        Me.ToolStrip12.Text = "ToolStrip12"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox5
        '
        Me.ToolStripTextBox5.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ToolStripTextBox5.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripTextBox5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ToolStripTextBox5.Margin = New System.Windows.Forms.Padding(3, 0, 1, 0)
        Me.ToolStripTextBox5.Name = "ToolStripTextBox5"
        Me.ToolStripTextBox5.Size = New System.Drawing.Size(100, 25)
        Me.ToolStripTextBox5.ToolTipText = "Type name of stock to plot"
        '
        'ToolStripButton50
        '
        Me.ToolStripButton50.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton50.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton50.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.ToolStripButton50.Name = "ToolStripButton50"
        Me.ToolStripButton50.Size = New System.Drawing.Size(23, 23)
        Me.ToolStripButton50.Text = "Plot expanded chart"
        '
        'XyChartNETCtl4
        '
        Me.XyChartNETCtl4.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
        Me.XyChartNETCtl4.CausesValidation = False
        Me.XyChartNETCtl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XyChartNETCtl4.Location = New System.Drawing.Point(0, 0)
        Me.XyChartNETCtl4.Name = "XyChartNETCtl4"
        Me.XyChartNETCtl4.Size = New System.Drawing.Size(229, 118)
        Me.XyChartNETCtl4.TabIndex = 0
        Me.XyChartNETCtl4.Title.Font = New System.Drawing.Font("Arial", 8.0!)
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupBox1.Location = New System.Drawing.Point(635, 279)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(57, 89)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Short Term Call"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 60)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Label17"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 40)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(45, 13)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Label16"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 20)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Label15"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(859, 563)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.SplitContainer3)
        Me.Controls.Add(Me.LinkLabel4)
        Me.Controls.Add(Me.LinkLabel5)
        Me.Controls.Add(Me.ToolStrip8)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ToolStrip7)
        Me.Controls.Add(Me.ToolStrip6)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ToolStrip5)
        Me.Controls.Add(Me.ToolStrip3)
        Me.Controls.Add(Me.ListBox7)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.ToolStrip4)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.ListBox6)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ListBox5)
        Me.Controls.Add(Me.ListBox4)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ListBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.XyChartNETCtl)
        Me.Controls.Add(Me.ListBox1)
        Me.KeyPreview = True
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LorveRio"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.ToolStrip5.ResumeLayout(False)
        Me.ToolStrip5.PerformLayout()
        Me.ToolStrip6.ResumeLayout(False)
        Me.ToolStrip6.PerformLayout()
        Me.ToolStrip7.ResumeLayout(False)
        Me.ToolStrip7.PerformLayout()
        Me.ToolStrip8.ResumeLayout(False)
        Me.ToolStrip8.PerformLayout()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip9.ResumeLayout(False)
        Me.ToolStrip9.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ToolStrip10.ResumeLayout(False)
        Me.ToolStrip10.PerformLayout()
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ToolStrip11.ResumeLayout(False)
        Me.ToolStrip11.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ToolStrip12.ResumeLayout(False)
        Me.ToolStrip12.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
