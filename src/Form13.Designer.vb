Partial Class Form13
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.ToolStrip14 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.ToolStrip13 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton58 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton59 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton61 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton62 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton60 = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton45 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton52 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton53 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton20 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.WebBrowser4 = New System.Windows.Forms.WebBrowser()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.WebBrowser3 = New System.Windows.Forms.WebBrowser()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip8 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton46 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton47 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButton5 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FundamentalAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListOfDataVendorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton48 = New System.Windows.Forms.ToolStripButton()
        Me.ListBox4 = New System.Windows.Forms.ListBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ToolStrip6 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton37 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton38 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton40 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton39 = New System.Windows.Forms.ToolStripButton()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ToolStrip7 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton41 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton42 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton43 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton44 = New System.Windows.Forms.ToolStripButton()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton30 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton31 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton32 = New System.Windows.Forms.ToolStripButton()
        Me.ListBox6 = New System.Windows.Forms.ListBox()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton25 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton27 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton28 = New System.Windows.Forms.ToolStripButton()
        Me.ListBox5 = New System.Windows.Forms.ListBox()
        Me.ToolStrip5 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton33 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton34 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton35 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton36 = New System.Windows.Forms.ToolStripButton()
        Me.ListBox7 = New System.Windows.Forms.ListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer8 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer9 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer10 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker3 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker4 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker5 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker6 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker7 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker8 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker9 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker10 = New System.ComponentModel.BackgroundWorker()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.ToolStrip14.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.ToolStrip13.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip8.SuspendLayout()
        Me.ToolStrip6.SuspendLayout()
        Me.ToolStrip7.SuspendLayout()
        Me.ToolStrip4.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.ToolStrip5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 30000
        '
        'Timer2
        '
        Me.Timer2.Interval = 180000
        '
        'Timer3
        '
        Me.Timer3.Interval = 180000
        '
        'Timer4
        '
        Me.Timer4.Interval = 300000
        '
        'Timer5
        '
        Me.Timer5.Interval = 60000
        '
        'Timer6
        '
        Me.Timer6.Interval = 500000
        '
        'Timer7
        '
        Me.Timer7.Interval = 30000
        '
        'Timer8
        '
        Me.Timer8.Interval = 30000
        '
        'Timer9
        '
        Me.Timer9.Interval = 30000
        '
        'Timer10
        '
        Me.Timer10.Interval = 1000
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'BackgroundWorker3
        '
        Me.BackgroundWorker3.WorkerReportsProgress = True
        Me.BackgroundWorker3.WorkerSupportsCancellation = True
        '
        'BackgroundWorker9
        '
        Me.BackgroundWorker9.WorkerSupportsCancellation = True
        '
        'BackgroundWorker10
        '
        Me.BackgroundWorker10.WorkerReportsProgress = True
        Me.BackgroundWorker10.WorkerSupportsCancellation = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(1011, 190)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 43
        Me.PictureBox1.TabStop = False
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.Location = New System.Drawing.Point(126, 653)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(0, 13)
        Me.LinkLabel5.TabIndex = 44
        Me.LinkLabel5.Visible = False
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Label20)
        Me.Panel10.Controls.Add(Me.PictureBox2)
        Me.Panel10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.Location = New System.Drawing.Point(924, 134)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(198, 20)
        Me.Panel10.TabIndex = 30
        '
        'Label20
        '
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label20.Location = New System.Drawing.Point(0, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(99, 20)
        Me.Label20.TabIndex = 0
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label20, "What is this?")
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Location = New System.Drawing.Point(178, 2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox2, "Explain buy, stop loss and hold values")
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel9.Controls.Add(Me.Label4)
        Me.Panel9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel9.Location = New System.Drawing.Point(924, 154)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(198, 110)
        Me.Panel9.TabIndex = 31
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Label15)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label2)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label16)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label17)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label23)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(198, 88)
        Me.FlowLayoutPanel1.TabIndex = 0
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 2)
        Me.Label15.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(0, 13)
        Me.Label15.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 2)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 2)
        Me.Label16.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(0, 13)
        Me.Label16.TabIndex = 2
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 2)
        Me.Label17.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(0, 13)
        Me.Label17.TabIndex = 3
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(3, 2)
        Me.Label23.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(0, 13)
        Me.Label23.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label4.Image = Global.LorveRio.My.Resources.Resources.backtest
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Location = New System.Drawing.Point(0, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(198, 22)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "            Backtest"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label4, "Backtest the signals")
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.Label22)
        Me.Panel20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel20.Location = New System.Drawing.Point(924, 272)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(198, 20)
        Me.Panel20.TabIndex = 32
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(2, 4)
        Me.Label22.Name = "Label22"
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Select trading style"
        '
        'ComboBox2
        '
        Me.ComboBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"Invest", "Day trading"})
        Me.ComboBox2.Location = New System.Drawing.Point(926, 297)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(186, 21)
        Me.ComboBox2.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.ComboBox2, "Select trading style")
        '
        'Button15
        '
        Me.Button15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button15.Location = New System.Drawing.Point(1112, 297)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(22, 21)
        Me.Button15.TabIndex = 34
        Me.Button15.Text = "$"
        Me.Button15.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button15, "Profit of the signals")
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label19)
        Me.Panel8.Controls.Add(Me.RadioButton6)
        Me.Panel8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.Location = New System.Drawing.Point(924, 326)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(198, 22)
        Me.Panel8.TabIndex = 35
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(2, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Chart period"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(100, 2)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabIndex = 1
        Me.RadioButton6.Text = "Intraday"
        Me.RadioButton6.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.RadioButton6, "Switch between intraday and end-of-day data")
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.RadioButton1)
        Me.Panel7.Controls.Add(Me.RadioButton2)
        Me.Panel7.Controls.Add(Me.RadioButton3)
        Me.Panel7.Controls.Add(Me.RadioButton4)
        Me.Panel7.Controls.Add(Me.RadioButton5)
        Me.Panel7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel7.BackColor = System.Drawing.SystemColors.Window
        Me.Panel7.Location = New System.Drawing.Point(924, 348)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(198, 66)
        Me.Panel7.TabIndex = 36
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(4, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Daily"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(100, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Five days"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(4, 23)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "Weekly"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(100, 23)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "Monthly"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(4, 43)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Text = "Quarterly"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label18)
        Me.Panel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Location = New System.Drawing.Point(924, 424)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(198, 20)
        Me.Panel6.TabIndex = 37
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(2, 4)
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Select indicator below"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"Franklin Oscillator", "RSI - Relative Strength Index", "Franklin Momentum Oscillator", "Custom Indicator", "ADX - Average Directional Index", "Ichimoku Cloud", "MACD - Moving Average Convergence Divergence", "Aroon Oscillator", "MFI - Money Flow Index", "ATR - Average True Range", "Super Trend Indicator", "PROC - Price Rate of Change", "CMF - Chaikin Money Flow", "EMA - Exponential Moving Average", "SMA - Simple Moving Average", "Bollinger Bands"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(926, 449)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(198, 180)
        Me.CheckedListBox1.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.CheckedListBox1, "Select up to three indicators")
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.Label21)
        Me.Panel18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel18.Location = New System.Drawing.Point(924, 424)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(198, 20)
        Me.Panel18.TabIndex = 39
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(2, 4)
        Me.Label21.Name = "Label21"
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Compare period"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.RadioButton10)
        Me.Panel19.Controls.Add(Me.RadioButton9)
        Me.Panel19.Controls.Add(Me.RadioButton8)
        Me.Panel19.Controls.Add(Me.RadioButton7)
        Me.Panel19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel19.BackColor = System.Drawing.SystemColors.Window
        Me.Panel19.Location = New System.Drawing.Point(924, 449)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(198, 46)
        Me.Panel19.TabIndex = 40
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Location = New System.Drawing.Point(100, 23)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.TabIndex = 3
        Me.RadioButton10.Text = "Five years"
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(4, 23)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.TabIndex = 2
        Me.RadioButton9.Text = "Two years"
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(100, 3)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.TabIndex = 1
        Me.RadioButton8.Text = "One year"
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(4, 3)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.TabIndex = 0
        Me.RadioButton7.Text = "Six months"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.Label3)
        Me.Panel15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel15.Location = New System.Drawing.Point(924, 424)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(198, 20)
        Me.Panel15.TabIndex = 41
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Alerts"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.FlowLayoutPanel3)
        Me.Panel16.Controls.Add(Me.Panel17)
        Me.Panel16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel16.Location = New System.Drawing.Point(924, 449)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(198, 170)
        Me.Panel16.TabIndex = 42
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.GroupBox1)
        Me.FlowLayoutPanel3.Controls.Add(Me.GroupBox2)
        Me.FlowLayoutPanel3.Controls.Add(Me.GroupBox3)
        Me.FlowLayoutPanel3.Controls.Add(Me.GroupBox4)
        Me.FlowLayoutPanel3.AutoScroll = True
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel3.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(198, 122)
        Me.FlowLayoutPanel3.TabIndex = 0
        Me.FlowLayoutPanel3.WrapContents = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.CheckBox2)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 66)
        Me.GroupBox1.TabIndex = 0
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(64, 38)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox2, "Price level of the alert")
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(6, 40)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 1
        Me.CheckBox3.Text = "Price"
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox3, "Alert when the price crosses this level")
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(64, 17)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Sell"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "Alert on a sell signal")
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(6, 17)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Buy"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox1, "Alert on a buy signal")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        Me.GroupBox2.Controls.Add(Me.CheckBox5)
        Me.GroupBox2.Controls.Add(Me.CheckBox6)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 75)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(172, 66)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(64, 38)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 20)
        Me.TextBox3.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox3, "Price level of the alert")
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(6, 40)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.TabIndex = 1
        Me.CheckBox4.Text = "Price"
        Me.CheckBox4.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox4, "Alert when the price crosses this level")
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(64, 17)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.TabIndex = 2
        Me.CheckBox5.Text = "Sell"
        Me.CheckBox5.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox5, "Alert on a sell signal")
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(6, 17)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.TabIndex = 3
        Me.CheckBox6.Text = "Buy"
        Me.CheckBox6.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox6, "Alert on a buy signal")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBox4)
        Me.GroupBox3.Controls.Add(Me.CheckBox7)
        Me.GroupBox3.Controls.Add(Me.CheckBox8)
        Me.GroupBox3.Controls.Add(Me.CheckBox9)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 147)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(172, 66)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.Visible = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(64, 38)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 20)
        Me.TextBox4.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox4, "Price level of the alert")
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(6, 40)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.TabIndex = 1
        Me.CheckBox7.Text = "Price"
        Me.CheckBox7.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox7, "Alert when the price crosses this level")
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(64, 17)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.TabIndex = 2
        Me.CheckBox8.Text = "Sell"
        Me.CheckBox8.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox8, "Alert on a sell signal")
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(6, 17)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.TabIndex = 3
        Me.CheckBox9.Text = "Buy"
        Me.CheckBox9.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox9, "Alert on a buy signal")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextBox5)
        Me.GroupBox4.Controls.Add(Me.CheckBox10)
        Me.GroupBox4.Controls.Add(Me.CheckBox11)
        Me.GroupBox4.Controls.Add(Me.CheckBox12)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 219)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(172, 66)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.Visible = False
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(64, 38)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(100, 20)
        Me.TextBox5.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox5, "Price level of the alert")
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(6, 40)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.TabIndex = 1
        Me.CheckBox10.Text = "Price"
        Me.CheckBox10.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox10, "Alert when the price crosses this level")
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(64, 17)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.TabIndex = 2
        Me.CheckBox11.Text = "Sell"
        Me.CheckBox11.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox11, "Alert on a sell signal")
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Location = New System.Drawing.Point(6, 17)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.TabIndex = 3
        Me.CheckBox12.Text = "Buy"
        Me.CheckBox12.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox12, "Alert on a buy signal")
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.CheckBox14)
        Me.Panel17.Controls.Add(Me.CheckBox13)
        Me.Panel17.BackColor = System.Drawing.SystemColors.Window
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel17.Location = New System.Drawing.Point(0, 122)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(198, 48)
        Me.Panel17.TabIndex = 1
        '
        'CheckBox14
        '
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Location = New System.Drawing.Point(4, 25)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.TabIndex = 0
        Me.CheckBox14.Text = "Auto trader"
        Me.CheckBox14.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox14, "Write the alert signals to autotrader.csv")
        '
        'CheckBox13
        '
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Location = New System.Drawing.Point(4, 4)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.TabIndex = 1
        Me.CheckBox13.Text = "Sound alert"
        Me.CheckBox13.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.CheckBox13, "Play a sound when an alert fires")
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel11.Location = New System.Drawing.Point(924, 40)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(198, 90)
        Me.Panel11.TabIndex = 29
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button11, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button12, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button13, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button14, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button5, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button6, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button7, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button8, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button9, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button10, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button4, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox1, 0, 2)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.TableLayoutPanel1.SetColumnSpan(Me.TextBox1, 7)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(198, 62)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button1.Image = Global.LorveRio.My.Resources.Resources.candlestick_outline
        Me.Button1.Location = New System.Drawing.Point(3, 3)
        Me.Button1.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 28)
        Me.Button1.TabIndex = 0
        Me.Button1.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button1, "Candlestick chart")
        '
        'Button2
        '
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button2.Image = Global.LorveRio.My.Resources.Resources.line
        Me.Button2.Location = New System.Drawing.Point(31, 3)
        Me.Button2.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(26, 28)
        Me.Button2.TabIndex = 1
        Me.Button2.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button2, "Line chart")
        '
        'Button3
        '
        Me.Button3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button3.Image = Global.LorveRio.My.Resources.Resources.ohlc
        Me.Button3.Location = New System.Drawing.Point(59, 3)
        Me.Button3.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(26, 28)
        Me.Button3.TabIndex = 2
        Me.Button3.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button3, "OHLC chart")
        '
        'Button11
        '
        Me.Button11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button11.Image = Global.LorveRio.My.Resources.Resources.Heikin
        Me.Button11.Location = New System.Drawing.Point(87, 3)
        Me.Button11.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(26, 28)
        Me.Button11.TabIndex = 3
        Me.Button11.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button11, "Heikin-Ashi chart")
        '
        'Button12
        '
        Me.Button12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button12.Image = Global.LorveRio.My.Resources.Resources.multiplecharts
        Me.Button12.Location = New System.Drawing.Point(115, 3)
        Me.Button12.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(26, 28)
        Me.Button12.TabIndex = 4
        Me.Button12.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button12, "Multiple charts")
        '
        'Button13
        '
        Me.Button13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button13.Image = Global.LorveRio.My.Resources.Resources.backtest
        Me.Button13.Location = New System.Drawing.Point(143, 3)
        Me.Button13.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(26, 28)
        Me.Button13.TabIndex = 5
        Me.Button13.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button13, "Backtest")
        '
        'Button14
        '
        Me.Button14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button14.Image = Global.LorveRio.My.Resources.Resources.run
        Me.Button14.Location = New System.Drawing.Point(171, 3)
        Me.Button14.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(26, 28)
        Me.Button14.TabIndex = 6
        Me.Button14.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button14, "Start or stop the stock filter")
        '
        'Button5
        '
        Me.Button5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button5.Image = Global.LorveRio.My.Resources.Resources.percentage
        Me.Button5.Location = New System.Drawing.Point(3, 33)
        Me.Button5.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(26, 28)
        Me.Button5.TabIndex = 7
        Me.Button5.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button5, "Percentage scale")
        '
        'Button6
        '
        Me.Button6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button6.Image = Global.LorveRio.My.Resources.Resources.percent
        Me.Button6.Location = New System.Drawing.Point(31, 33)
        Me.Button6.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(26, 28)
        Me.Button6.TabIndex = 8
        Me.Button6.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button6, "Support and resistance lines")
        '
        'Button7
        '
        Me.Button7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button7.Image = Global.LorveRio.My.Resources.Resources.trendline
        Me.Button7.Location = New System.Drawing.Point(59, 33)
        Me.Button7.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(26, 28)
        Me.Button7.TabIndex = 9
        Me.Button7.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button7, "Trend line")
        '
        'Button8
        '
        Me.Button8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button8.Image = Global.LorveRio.My.Resources.Resources.draw
        Me.Button8.Location = New System.Drawing.Point(87, 33)
        Me.Button8.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(26, 28)
        Me.Button8.TabIndex = 10
        Me.Button8.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button8, "Draw on the chart")
        '
        'Button9
        '
        Me.Button9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button9.Image = Global.LorveRio.My.Resources.Resources.suspstance
        Me.Button9.Location = New System.Drawing.Point(115, 33)
        Me.Button9.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(26, 28)
        Me.Button9.TabIndex = 11
        Me.Button9.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button9, "Signal, stop-loss and target lines")
        '
        'Button10
        '
        Me.Button10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button10.Image = Global.LorveRio.My.Resources.Resources.buysell
        Me.Button10.Location = New System.Drawing.Point(143, 33)
        Me.Button10.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(26, 28)
        Me.Button10.TabIndex = 12
        Me.Button10.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.Button10, "Buy and sell arrows")
        '
        'Button4
        '
        Me.Button4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button4.Image = Global.LorveRio.My.Resources.Resources.mountain
        Me.Button4.Location = New System.Drawing.Point(171, 33)
        Me.Button4.Margin = New System.Windows.Forms.Padding(1, 1, 1, 1)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(26, 28)
        Me.Button4.TabIndex = 13
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TextBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TextBox1.ForeColor = System.Drawing.Color.Gray
        Me.TextBox1.Location = New System.Drawing.Point(3, 63)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(192, 20)
        Me.TextBox1.TabIndex = 14
        Me.TextBox1.Text = "Type stock name"
        Me.ToolTip1.SetToolTip(Me.TextBox1, "Type stock name")
        '
        'Panel14
        '
        Me.Panel14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel14.BackColor = System.Drawing.Color.LightGray
        Me.Panel14.Location = New System.Drawing.Point(920, 12)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(216, 24)
        Me.Panel14.TabIndex = 24
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.ToolStrip14)
        Me.Panel13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel13.BackColor = System.Drawing.Color.LightGray
        Me.Panel13.Location = New System.Drawing.Point(920, 12)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(216, 24)
        Me.Panel13.TabIndex = 23
        '
        'ToolStrip14
        '
        Me.ToolStrip14.BackColor = System.Drawing.Color.LightGray
        Me.ToolStrip14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip14.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip14.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripSeparator1, Me.ToolStripButton8, Me.ToolStripButton9})
        Me.ToolStrip14.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip14.Name = "ToolStrip14"
        Me.ToolStrip14.Size = New System.Drawing.Size(216, 24)
        Me.ToolStrip14.TabIndex = 0
        Me.ToolStrip14.Text = "ToolStrip14"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(50, 22)
        Me.ToolStripButton5.Text = "Refresh"
        Me.ToolStripButton5.ToolTipText = "Refresh this table or chart"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripButton6.Text = "Delete"
        Me.ToolStripButton6.ToolTipText = "Delete the selected stock"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripButton8.Text = "Export"
        Me.ToolStripButton8.ToolTipText = "Open in Excel or export"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButton9.Text = "Chart"
        Me.ToolStripButton9.ToolTipText = "Back to chart"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.ToolStrip13)
        Me.Panel12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel12.Location = New System.Drawing.Point(920, 12)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(216, 24)
        Me.Panel12.TabIndex = 22
        '
        'ToolStrip13
        '
        Me.ToolStrip13.BackColor = System.Drawing.Color.LightGray
        Me.ToolStrip13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip13.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip13.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton58, Me.ToolStripButton59, Me.ToolStripButton61, Me.ToolStripButton62, Me.ToolStripSeparator3, Me.ToolStripButton60})
        Me.ToolStrip13.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip13.Name = "ToolStrip13"
        Me.ToolStrip13.Size = New System.Drawing.Size(216, 24)
        Me.ToolStrip13.TabIndex = 0
        Me.ToolStrip13.Text = "ToolStrip13"
        '
        'ToolStripButton58
        '
        Me.ToolStripButton58.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton58.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton58.Name = "ToolStripButton58"
        Me.ToolStripButton58.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton58.Text = "<"
        Me.ToolStripButton58.ToolTipText = "Scroll left"
        '
        'ToolStripButton59
        '
        Me.ToolStripButton59.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton59.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton59.Name = "ToolStripButton59"
        Me.ToolStripButton59.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton59.Text = ">"
        Me.ToolStripButton59.ToolTipText = "Scroll right"
        '
        'ToolStripButton61
        '
        Me.ToolStripButton61.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton61.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton61.Name = "ToolStripButton61"
        Me.ToolStripButton61.Size = New System.Drawing.Size(38, 22)
        Me.ToolStripButton61.Text = "Zoom"
        Me.ToolStripButton61.ToolTipText = "Zoom in"
        '
        'ToolStripButton62
        '
        Me.ToolStripButton62.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton62.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton62.Name = "ToolStripButton62"
        Me.ToolStripButton62.Size = New System.Drawing.Size(50, 22)
        Me.ToolStripButton62.Text = "Refresh"
        Me.ToolStripButton62.ToolTipText = "Refresh chart"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton60
        '
        Me.ToolStripButton60.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton60.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton60.Name = "ToolStripButton60"
        Me.ToolStripButton60.Size = New System.Drawing.Size(46, 22)
        Me.ToolStripButton60.Text = "Theme"
        Me.ToolStripButton60.ToolTipText = "Dark or light chart"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Location = New System.Drawing.Point(126, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(790, 24)
        Me.Panel1.TabIndex = 21
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.LightGray
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton10, Me.ToolStripButton12, Me.ToolStripButton11, Me.ToolStripButton13, Me.ToolStripSeparator4, Me.ToolStripButton15, Me.ToolStripButton14, Me.ToolStripSeparator7, Me.ToolStripTextBox1, Me.ToolStripButton22, Me.ToolStripButton45, Me.ToolStripSeparator6, Me.ToolStripButton18, Me.ToolStripButton19, Me.ToolStripSeparator5, Me.ToolStripButton24, Me.ToolStripButton52, Me.ToolStripButton53, Me.ToolStripDropDownButton3, Me.ToolStripButton20, Me.ToolStripButton16, Me.ToolStripButton21})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(790, 24)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(53, 22)
        Me.ToolStripButton10.Text = "Settings"
        Me.ToolStripButton10.ToolTipText = "Database settings"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(58, 22)
        Me.ToolStripButton12.Text = "Stock list"
        Me.ToolStripButton12.ToolTipText = "Select the default stock list"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(39, 22)
        Me.ToolStripButton11.Text = "Index"
        Me.ToolStripButton11.ToolTipText = "Select the default index"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.Image = Global.LorveRio.My.Resources.Resources.India
        Me.ToolStripButton13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton13.Text = "Country"
        Me.ToolStripButton13.ToolTipText = "Select the economy or country"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Size = New System.Drawing.Size(37, 22)
        Me.ToolStripButton15.Text = "Filter"
        Me.ToolStripButton15.ToolTipText = "Start stock filter"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton14.Enabled = False
        Me.ToolStripButton14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton14.Text = "Stop"
        Me.ToolStripButton14.ToolTipText = "Stop stock filter"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ToolStripTextBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(150, 25)
        Me.ToolStripTextBox1.ToolTipText = "Type in the name of the stock to search"
        '
        'ToolStripButton22
        '
        Me.ToolStripButton22.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton22.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton22.Name = "ToolStripButton22"
        Me.ToolStripButton22.Size = New System.Drawing.Size(46, 22)
        Me.ToolStripButton22.Text = "Search"
        Me.ToolStripButton22.ToolTipText = "Search"
        '
        'ToolStripButton45
        '
        Me.ToolStripButton45.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton45.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton45.Name = "ToolStripButton45"
        Me.ToolStripButton45.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButton45.Text = "Chart"
        Me.ToolStripButton45.ToolTipText = "Back to the chart of the first stock"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton18.Name = "ToolStripButton18"
        Me.ToolStripButton18.Size = New System.Drawing.Size(37, 22)
        Me.ToolStripButton18.Text = "News"
        Me.ToolStripButton18.ToolTipText = "News headlines"
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton19.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton19.Name = "ToolStripButton19"
        Me.ToolStripButton19.Size = New System.Drawing.Size(31, 22)
        Me.ToolStripButton19.Text = "RSS"
        Me.ToolStripButton19.ToolTipText = "Setup news feed channel"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton24.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton24.Name = "ToolStripButton24"
        Me.ToolStripButton24.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton24.Text = "Save"
        Me.ToolStripButton24.ToolTipText = "Save chart as image"
        '
        'ToolStripButton52
        '
        Me.ToolStripButton52.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton52.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton52.Name = "ToolStripButton52"
        Me.ToolStripButton52.Size = New System.Drawing.Size(36, 22)
        Me.ToolStripButton52.Text = "Print"
        Me.ToolStripButton52.ToolTipText = "Print chart"
        '
        'ToolStripButton53
        '
        Me.ToolStripButton53.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton53.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton53.Name = "ToolStripButton53"
        Me.ToolStripButton53.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripButton53.Text = "Preview"
        Me.ToolStripButton53.ToolTipText = "Print preview"
        '
        'ToolStripDropDownButton3
        '
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem41, Me.ToolStripMenuItem4, Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem17, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20, Me.ToolStripMenuItem18, Me.ToolStripMenuItem5})
        Me.ToolStripDropDownButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton3.Name = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton3.Size = New System.Drawing.Size(45, 22)
        Me.ToolStripDropDownButton3.Text = "Help"
        Me.ToolStripDropDownButton3.ToolTipText = "Help"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem41.Text = "LorveRio tutorial"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem4.Text = "LorveRio support page"
        '
        'ExplainBuyStopLossAndHoldValuesToolStripMenuItem
        '
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Name = "ExplainBuyStopLossAndHoldValuesToolStripMenuItem"
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Text = "Explain buy, stop loss and hold values"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem2, Me.ToolStripMenuItem21, Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(261, 22)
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
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem2.Text = "Ichimoku Cloud"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem21.Text = "Average Directional Index (ADX)"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem22.Text = "Heikin-Ashi"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem23.Text = "Williams %R"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem24.Text = "Average True Range (ATR)"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem25.Text = "Trailing stop"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem26.Text = "Bollinger Bands"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem17.Text = "Basics of stocks trading"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem19.Text = "Basics of options trading"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem20.Text = "Basics of commodity trading"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem18.Text = "Basics of futures trading"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem5.Text = "Basics of technical analysis"
        '
        'ToolStripButton20
        '
        Me.ToolStripButton20.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton20.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton20.Name = "ToolStripButton20"
        Me.ToolStripButton20.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripButton20.Text = "Web"
        Me.ToolStripButton20.ToolTipText = "Open the LorveRio website"
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton16.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton16.Name = "ToolStripButton16"
        Me.ToolStripButton16.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton16.Text = "X"
        Me.ToolStripButton16.ToolTipText = "Follow LorveRio on X"
        '
        'ToolStripButton21
        '
        Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton21.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton21.Name = "ToolStripButton21"
        Me.ToolStripButton21.Size = New System.Drawing.Size(55, 22)
        Me.ToolStripButton21.Text = "YouTube"
        Me.ToolStripButton21.ToolTipText = "LorveRio YouTube channel"
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer6.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer6.Location = New System.Drawing.Point(126, 36)
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.WebBrowser2)
        Me.SplitContainer6.Panel1.Controls.Add(Me.WebBrowser4)
        Me.SplitContainer6.Panel1.Controls.Add(Me.HScrollBar1)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.FlowLayoutPanel2)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Size = New System.Drawing.Size(1010, 617)
        Me.SplitContainer6.SplitterDistance = 790
        Me.SplitContainer6.SplitterWidth = 4
        Me.SplitContainer6.TabIndex = 25
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser2.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.ScriptErrorsSuppressed = True
        Me.WebBrowser2.ScrollBarsEnabled = False
        Me.WebBrowser2.Size = New System.Drawing.Size(790, 617)
        Me.WebBrowser2.TabIndex = 0
        '
        'WebBrowser4
        '
        Me.WebBrowser4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser4.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser4.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser4.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser4.Name = "WebBrowser4"
        Me.WebBrowser4.ScriptErrorsSuppressed = True
        Me.WebBrowser4.ScrollBarsEnabled = False
        Me.WebBrowser4.Size = New System.Drawing.Size(790, 617)
        Me.WebBrowser4.TabIndex = 1
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HScrollBar1.Location = New System.Drawing.Point(40, 597)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(680, 17)
        Me.HScrollBar1.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.HScrollBar1, "Move scroll button of mouse")
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(216, 617)
        Me.FlowLayoutPanel2.TabIndex = 0
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(126, 36)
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
        Me.DataGridView1.Size = New System.Drawing.Size(1010, 517)
        Me.DataGridView1.TabIndex = 27
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.SplitContainer1.Location = New System.Drawing.Point(126, 36)
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer1.Size = New System.Drawing.Size(1010, 517)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.SplitterIncrement = 2
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 28
        '
        'DataGridView2
        '
        Me.DataGridView2.BackgroundColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DataGridView2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView2.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.Size = New System.Drawing.Size(1010, 200)
        Me.DataGridView2.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ToolStrip1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer2.Size = New System.Drawing.Size(1010, 314)
        Me.SplitContainer2.SplitterDistance = 30
        Me.SplitContainer2.SplitterWidth = 2
        Me.SplitContainer2.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripComboBox1, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator8, Me.ToolStripComboBox2, Me.ToolStripButton23})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1010, 30)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "<"
        Me.ToolStripButton1.ToolTipText = "Click to go back"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = ">"
        Me.ToolStripButton2.ToolTipText = "Click to go forward"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(400, 23)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripButton3.Text = "Reload"
        Me.ToolStripButton3.ToolTipText = "Reload this page"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton4.Text = "Stop"
        Me.ToolStripButton4.ToolTipText = "Stop loading this page"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBox2
        '
        Me.ToolStripComboBox2.MaxDropDownItems = 12
        Me.ToolStripComboBox2.Name = "ToolStripComboBox2"
        Me.ToolStripComboBox2.Size = New System.Drawing.Size(160, 25)
        Me.ToolStripComboBox2.ToolTipText = "Select news channel"
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton23.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton23.Name = "ToolStripButton23"
        Me.ToolStripButton23.Size = New System.Drawing.Size(63, 22)
        Me.ToolStripButton23.Text = "Setup RSS"
        Me.ToolStripButton23.ToolTipText = "Setup RSS feed"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(1010, 282)
        Me.WebBrowser1.TabIndex = 0
        '
        'WebBrowser3
        '
        Me.WebBrowser3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser3.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser3.Location = New System.Drawing.Point(126, 36)
        Me.WebBrowser3.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser3.Name = "WebBrowser3"
        Me.WebBrowser3.ScriptErrorsSuppressed = True
        Me.WebBrowser3.ScrollBarsEnabled = False
        Me.WebBrowser3.Size = New System.Drawing.Size(1010, 617)
        Me.WebBrowser3.TabIndex = 26
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.LightGray
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1, Me.ToolStripProgressBar2, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 659)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1264, 22)
        Me.StatusStrip1.TabIndex = 45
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
        'ToolStrip8
        '
        Me.ToolStrip8.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip8.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip8.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton46, Me.ToolStripButton47, Me.ToolStripDropDownButton5, Me.ToolStripButton48})
        Me.ToolStrip8.Location = New System.Drawing.Point(12, 12)
        Me.ToolStrip8.Name = "ToolStrip8"
        Me.ToolStrip8.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip8.TabIndex = 0
        Me.ToolStrip8.Text = "ToolStrip8"
        '
        'ToolStripButton46
        '
        Me.ToolStripButton46.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton46.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton46.Name = "ToolStripButton46"
        Me.ToolStripButton46.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton46.Text = "Add"
        Me.ToolStripButton46.ToolTipText = "Add database"
        '
        'ToolStripButton47
        '
        Me.ToolStripButton47.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton47.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton47.Name = "ToolStripButton47"
        Me.ToolStripButton47.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton47.Text = "Del"
        Me.ToolStripButton47.ToolTipText = "Delete from database"
        '
        'ToolStripDropDownButton5
        '
        Me.ToolStripDropDownButton5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem39, Me.ToolStripMenuItem40, Me.FundamentalAnalysisToolStripMenuItem, Me.ListOfDataVendorsToolStripMenuItem})
        Me.ToolStripDropDownButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton5.Name = "ToolStripDropDownButton5"
        Me.ToolStripDropDownButton5.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton5.Text = "Data"
        Me.ToolStripDropDownButton5.ToolTipText = "Download data"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(252, 22)
        Me.ToolStripMenuItem39.Text = "Metastock Datalink (All markets)"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(252, 22)
        Me.ToolStripMenuItem40.Text = "How to download data? (Tutorial)"
        '
        'FundamentalAnalysisToolStripMenuItem
        '
        Me.FundamentalAnalysisToolStripMenuItem.Name = "FundamentalAnalysisToolStripMenuItem"
        Me.FundamentalAnalysisToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.FundamentalAnalysisToolStripMenuItem.Text = "Fundamental analysis"
        '
        'ListOfDataVendorsToolStripMenuItem
        '
        Me.ListOfDataVendorsToolStripMenuItem.Name = "ListOfDataVendorsToolStripMenuItem"
        Me.ListOfDataVendorsToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.ListOfDataVendorsToolStripMenuItem.Text = "List of data vendors"
        '
        'ToolStripButton48
        '
        Me.ToolStripButton48.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton48.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton48.Name = "ToolStripButton48"
        Me.ToolStripButton48.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton48.Text = "Lic"
        Me.ToolStripButton48.ToolTipText = "License information"
        '
        'ListBox4
        '
        Me.ListBox4.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox4.FormattingEnabled = True
        Me.ListBox4.Location = New System.Drawing.Point(12, 37)
        Me.ListBox4.Name = "ListBox4"
        Me.ListBox4.Size = New System.Drawing.Size(104, 56)
        Me.ListBox4.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ListBox4, "Database")
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(12, 99)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(104, 21)
        Me.ComboBox1.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ComboBox1, "Select exchange")
        '
        'ToolStrip6
        '
        Me.ToolStrip6.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip6.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton37, Me.ToolStripButton38, Me.ToolStripButton40, Me.ToolStripButton39})
        Me.ToolStrip6.Location = New System.Drawing.Point(12, 126)
        Me.ToolStrip6.Name = "ToolStrip6"
        Me.ToolStrip6.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip6.TabIndex = 3
        Me.ToolStrip6.Text = "ToolStrip6"
        '
        'ToolStripButton37
        '
        Me.ToolStripButton37.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton37.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton37.Name = "ToolStripButton37"
        Me.ToolStripButton37.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton37.Text = "Add"
        Me.ToolStripButton37.ToolTipText = "Search/Add to stocklist"
        '
        'ToolStripButton38
        '
        Me.ToolStripButton38.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton38.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton38.Name = "ToolStripButton38"
        Me.ToolStripButton38.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton38.Text = "Del"
        Me.ToolStripButton38.ToolTipText = "Delete from stocklist"
        '
        'ToolStripButton40
        '
        Me.ToolStripButton40.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton40.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton40.Name = "ToolStripButton40"
        Me.ToolStripButton40.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton40.Text = "Data"
        Me.ToolStripButton40.ToolTipText = "Data table"
        '
        'ToolStripButton39
        '
        Me.ToolStripButton39.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton39.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton39.Name = "ToolStripButton39"
        Me.ToolStripButton39.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton39.Text = "Multi"
        Me.ToolStripButton39.ToolTipText = "Multiple charts"
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(12, 151)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(104, 259)
        Me.ListBox1.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.ListBox1, "Stock list")
        '
        'ToolStrip7
        '
        Me.ToolStrip7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip7.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip7.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip7.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton41, Me.ToolStripButton42, Me.ToolStripButton43, Me.ToolStripButton44})
        Me.ToolStrip7.Location = New System.Drawing.Point(12, 416)
        Me.ToolStrip7.Name = "ToolStrip7"
        Me.ToolStrip7.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip7.TabIndex = 5
        Me.ToolStrip7.Text = "ToolStrip7"
        '
        'ToolStripButton41
        '
        Me.ToolStripButton41.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton41.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton41.Name = "ToolStripButton41"
        Me.ToolStripButton41.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton41.Text = "Add"
        Me.ToolStripButton41.ToolTipText = "Add to buylist"
        '
        'ToolStripButton42
        '
        Me.ToolStripButton42.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton42.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton42.Name = "ToolStripButton42"
        Me.ToolStripButton42.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton42.Text = "Del"
        Me.ToolStripButton42.ToolTipText = "Delete from buylist"
        '
        'ToolStripButton43
        '
        Me.ToolStripButton43.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton43.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton43.Name = "ToolStripButton43"
        Me.ToolStripButton43.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton43.Text = "Table"
        Me.ToolStripButton43.ToolTipText = "View buylist table"
        '
        'ToolStripButton44
        '
        Me.ToolStripButton44.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton44.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton44.Name = "ToolStripButton44"
        Me.ToolStripButton44.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton44.Text = "Chart"
        Me.ToolStripButton44.ToolTipText = "Buylist status chart"
        '
        'ListBox2
        '
        Me.ListBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(12, 441)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(104, 104)
        Me.ListBox2.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ListBox2, "Buy list")
        '
        'ListBox3
        '
        Me.ListBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.Location = New System.Drawing.Point(12, 551)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(104, 102)
        Me.ListBox3.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.ListBox3, "Sell list")
        '
        'ToolStrip4
        '
        Me.ToolStrip4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip4.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton29, Me.ToolStripButton30, Me.ToolStripButton31, Me.ToolStripButton32})
        Me.ToolStrip4.Location = New System.Drawing.Point(1146, 12)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip4.TabIndex = 8
        Me.ToolStrip4.Text = "ToolStrip4"
        '
        'ToolStripButton29
        '
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton29.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton29.Name = "ToolStripButton29"
        Me.ToolStripButton29.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton29.Text = "Add"
        Me.ToolStripButton29.ToolTipText = "Add to watchlist"
        '
        'ToolStripButton30
        '
        Me.ToolStripButton30.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton30.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton30.Name = "ToolStripButton30"
        Me.ToolStripButton30.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton30.Text = "Del"
        Me.ToolStripButton30.ToolTipText = "Delete from watchlist"
        '
        'ToolStripButton31
        '
        Me.ToolStripButton31.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton31.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton31.Name = "ToolStripButton31"
        Me.ToolStripButton31.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton31.Text = "Table"
        Me.ToolStripButton31.ToolTipText = "View/Edit watchlist"
        '
        'ToolStripButton32
        '
        Me.ToolStripButton32.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton32.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton32.Name = "ToolStripButton32"
        Me.ToolStripButton32.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton32.Text = "Chart"
        Me.ToolStripButton32.ToolTipText = "Watchlist status chart"
        '
        'ListBox6
        '
        Me.ListBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox6.FormattingEnabled = True
        Me.ListBox6.Location = New System.Drawing.Point(1146, 37)
        Me.ListBox6.Name = "ListBox6"
        Me.ListBox6.Size = New System.Drawing.Size(104, 186)
        Me.ListBox6.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.ListBox6, "Watchlist")
        '
        'ToolStrip3
        '
        Me.ToolStrip3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton25, Me.ToolStripButton26, Me.ToolStripButton27, Me.ToolStripButton28})
        Me.ToolStrip3.Location = New System.Drawing.Point(1146, 229)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip3.TabIndex = 10
        Me.ToolStrip3.Text = "ToolStrip3"
        '
        'ToolStripButton25
        '
        Me.ToolStripButton25.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton25.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton25.Name = "ToolStripButton25"
        Me.ToolStripButton25.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton25.Text = "Add"
        Me.ToolStripButton25.ToolTipText = "Add to portfolio"
        '
        'ToolStripButton26
        '
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton26.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton26.Name = "ToolStripButton26"
        Me.ToolStripButton26.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton26.Text = "Del"
        Me.ToolStripButton26.ToolTipText = "Delete from portfolio"
        '
        'ToolStripButton27
        '
        Me.ToolStripButton27.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton27.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton27.Name = "ToolStripButton27"
        Me.ToolStripButton27.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton27.Text = "Table"
        Me.ToolStripButton27.ToolTipText = "View/Edit portfolio"
        '
        'ToolStripButton28
        '
        Me.ToolStripButton28.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton28.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton28.Name = "ToolStripButton28"
        Me.ToolStripButton28.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton28.Text = "Chart"
        Me.ToolStripButton28.ToolTipText = "Portfolio status chart"
        '
        'ListBox5
        '
        Me.ListBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox5.FormattingEnabled = True
        Me.ListBox5.Location = New System.Drawing.Point(1146, 254)
        Me.ListBox5.Name = "ListBox5"
        Me.ListBox5.Size = New System.Drawing.Size(104, 173)
        Me.ListBox5.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.ListBox5, "Portfolio")
        '
        'ToolStrip5
        '
        Me.ToolStrip5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip5.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip5.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton33, Me.ToolStripButton34, Me.ToolStripButton35, Me.ToolStripButton36})
        Me.ToolStrip5.Location = New System.Drawing.Point(1146, 428)
        Me.ToolStrip5.Name = "ToolStrip5"
        Me.ToolStrip5.Size = New System.Drawing.Size(104, 25)
        Me.ToolStrip5.TabIndex = 12
        Me.ToolStrip5.Text = "ToolStrip5"
        '
        'ToolStripButton33
        '
        Me.ToolStripButton33.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton33.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton33.Name = "ToolStripButton33"
        Me.ToolStripButton33.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton33.Text = "Add"
        Me.ToolStripButton33.ToolTipText = "Add to tradebook"
        '
        'ToolStripButton34
        '
        Me.ToolStripButton34.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton34.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton34.Name = "ToolStripButton34"
        Me.ToolStripButton34.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton34.Text = "Del"
        Me.ToolStripButton34.ToolTipText = "Delete from tradebook"
        '
        'ToolStripButton35
        '
        Me.ToolStripButton35.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton35.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton35.Name = "ToolStripButton35"
        Me.ToolStripButton35.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton35.Text = "Table"
        Me.ToolStripButton35.ToolTipText = "View/Edit tradebook"
        '
        'ToolStripButton36
        '
        Me.ToolStripButton36.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton36.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton36.Name = "ToolStripButton36"
        Me.ToolStripButton36.Size = New System.Drawing.Size(27, 22)
        Me.ToolStripButton36.Text = "Chart"
        Me.ToolStripButton36.ToolTipText = "Tradebook status chart"
        '
        'ListBox7
        '
        Me.ListBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox7.FormattingEnabled = True
        Me.ListBox7.Location = New System.Drawing.Point(1146, 453)
        Me.ListBox7.Name = "ListBox7"
        Me.ListBox7.Size = New System.Drawing.Size(104, 200)
        Me.ListBox7.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.ListBox7, "Trade book")
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(2, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "d" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(2, 160)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "c" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "k" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "i" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(2, 450)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "b" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "u" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "y" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "i" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(2, 560)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "i" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t"
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(1252, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "w" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "c" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "h" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "i" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(1252, 263)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "p" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "r" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "f" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "l" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "i" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o"
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(1252, 462)
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "t" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "r" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "d" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "b" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "k"
        '
        'Form13
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LinkLabel5)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel9)
        Me.Controls.Add(Me.Panel20)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.Panel18)
        Me.Controls.Add(Me.Panel19)
        Me.Controls.Add(Me.Panel15)
        Me.Controls.Add(Me.Panel16)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel14)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SplitContainer6)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.WebBrowser3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip8)
        Me.Controls.Add(Me.ListBox4)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.ToolStrip6)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ToolStrip7)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.ListBox3)
        Me.Controls.Add(Me.ToolStrip4)
        Me.Controls.Add(Me.ListBox6)
        Me.Controls.Add(Me.ToolStrip3)
        Me.Controls.Add(Me.ListBox5)
        Me.Controls.Add(Me.ToolStrip5)
        Me.Controls.Add(Me.ListBox7)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Name = "Form13"
        Me.Text = "LorveRio Advanced"
        Me.ToolStrip5.ResumeLayout(False)
        Me.ToolStrip5.PerformLayout()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.ToolStrip7.ResumeLayout(False)
        Me.ToolStrip7.PerformLayout()
        Me.ToolStrip6.ResumeLayout(False)
        Me.ToolStrip6.PerformLayout()
        Me.ToolStrip8.ResumeLayout(False)
        Me.ToolStrip8.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip13.ResumeLayout(False)
        Me.ToolStrip13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.ToolStrip14.ResumeLayout(False)
        Me.ToolStrip14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar2 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStrip8 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton46 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton47 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownButton5 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton48 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ListBox7 As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ListBox6 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ToolStrip6 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton37 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton38 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton39 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton40 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip7 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton41 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton42 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton43 As System.Windows.Forms.ToolStripButton
End Class
