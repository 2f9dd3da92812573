<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form8
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown8 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown9 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown10 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.NumericUpDown11 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown12 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown13 = New System.Windows.Forms.NumericUpDown()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1, ComboBox1: the database whose settings and stocks are shown
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Database"
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(80, 12)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(12, 42)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 240)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1: end of day charts
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.NumericUpDown1, Me.Label3, Me.NumericUpDown2, Me.Label4, Me.NumericUpDown3, Me.Label5, Me.NumericUpDown4, Me.Label6, Me.NumericUpDown5, Me.CheckBox1, Me.CheckBox2, Me.Label7, Me.NumericUpDown6, Me.Button1})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Text = "End of day charts"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 17)
        Me.Label2.Text = "EMA 1 period"
        Me.NumericUpDown1.Location = New System.Drawing.Point(140, 15)
        Me.NumericUpDown1.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 47)
        Me.Label3.Text = "EMA 2 period"
        Me.NumericUpDown2.Location = New System.Drawing.Point(140, 45)
        Me.NumericUpDown2.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 77)
        Me.Label4.Text = "SMA 1 period"
        Me.NumericUpDown3.Location = New System.Drawing.Point(140, 75)
        Me.NumericUpDown3.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown3.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 107)
        Me.Label5.Text = "SMA 2 period"
        Me.NumericUpDown4.Location = New System.Drawing.Point(140, 105)
        Me.NumericUpDown4.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown4.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 137)
        Me.Label6.Text = "Price pane height (%)"
        Me.NumericUpDown5.Location = New System.Drawing.Point(140, 135)
        Me.NumericUpDown5.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown5.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(225, 16)
        Me.CheckBox1.Text = "Show moving averages"
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(225, 46)
        Me.CheckBox2.Text = "Simulate trades"
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(225, 77)
        Me.Label7.Text = "Simulation runs"
        Me.NumericUpDown6.Location = New System.Drawing.Point(315, 75)
        Me.NumericUpDown6.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown6.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Button1.Location = New System.Drawing.Point(300, 180)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "Save"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabPage2: intraday charts
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.NumericUpDown7, Me.Label9, Me.NumericUpDown8, Me.Label10, Me.NumericUpDown9, Me.CheckBox3, Me.CheckBox4, Me.Label11, Me.NumericUpDown10, Me.Button2})
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Text = "Intraday charts"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 17)
        Me.Label8.Text = "SMA 1 period"
        Me.NumericUpDown7.Location = New System.Drawing.Point(140, 15)
        Me.NumericUpDown7.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown7.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown7.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 47)
        Me.Label9.Text = "SMA 2 period"
        Me.NumericUpDown8.Location = New System.Drawing.Point(140, 45)
        Me.NumericUpDown8.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown8.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown8.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 77)
        Me.Label10.Text = "Price pane height (%)"
        Me.NumericUpDown9.Location = New System.Drawing.Point(140, 75)
        Me.NumericUpDown9.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown9.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown9.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(225, 16)
        Me.CheckBox3.Text = "Show moving averages"
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(225, 46)
        Me.CheckBox4.Text = "Simulate trades"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(225, 77)
        Me.Label11.Text = "Simulation runs"
        Me.NumericUpDown10.Location = New System.Drawing.Point(315, 75)
        Me.NumericUpDown10.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown10.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown10.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Button2.Location = New System.Drawing.Point(300, 180)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Text = "Save"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TabPage3: delete stocks from the database's folders
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButton1, Me.RadioButton2, Me.CheckedListBox1, Me.Button3})
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Text = "Delete stocks"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(15, 12)
        Me.RadioButton1.Text = "End of day"
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(120, 12)
        Me.RadioButton2.Text = "Intraday"
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(15, 38)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(360, 124)
        Me.Button3.Location = New System.Drawing.Point(300, 180)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.Text = "Delete"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TabPage4: refresh timers of local databases (seconds)
        '
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label12, Me.NumericUpDown11, Me.Label13, Me.NumericUpDown12, Me.Label14, Me.NumericUpDown13, Me.Button4})
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Text = "Timers"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 17)
        Me.Label12.Text = "Chart refresh (seconds)"
        Me.NumericUpDown11.Location = New System.Drawing.Point(200, 15)
        Me.NumericUpDown11.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown11.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown11.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 47)
        Me.Label13.Text = "Table refresh (seconds)"
        Me.NumericUpDown12.Location = New System.Drawing.Point(200, 45)
        Me.NumericUpDown12.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown12.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown12.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 77)
        Me.Label14.Text = "Intraday chart refresh (seconds)"
        Me.NumericUpDown13.Location = New System.Drawing.Point(200, 75)
        Me.NumericUpDown13.Size = New System.Drawing.Size(70, 20)
        Me.NumericUpDown13.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown13.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.Button4.Location = New System.Drawing.Point(300, 180)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.Text = "Save"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TabPage5: add a local database
        '
        Me.TabPage5.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label15, Me.TextBox1, Me.Label17, Me.TextBox2, Me.Button6, Me.Label18, Me.TextBox3, Me.Button7, Me.Button5})
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Text = "Add database"
        Me.TabPage5.UseVisualStyleBackColor = True
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 17)
        Me.Label15.Text = "Name"
        Me.TextBox1.Location = New System.Drawing.Point(120, 14)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(150, 20)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(15, 47)
        Me.Label17.Text = "End of day folder"
        Me.TextBox2.Location = New System.Drawing.Point(120, 44)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(210, 20)
        Me.Button6.Location = New System.Drawing.Point(335, 43)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(40, 22)
        Me.Button6.Text = "..."
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(15, 77)
        Me.Label18.Text = "Intraday folder"
        Me.TextBox3.Location = New System.Drawing.Point(120, 74)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(210, 20)
        Me.Button7.Location = New System.Drawing.Point(335, 73)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(40, 22)
        Me.Button7.Text = "..."
        Me.Button5.Location = New System.Drawing.Point(275, 180)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(100, 23)
        Me.Button5.Text = "Add database"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label16: what the last action did
        '
        Me.Label16.Location = New System.Drawing.Point(12, 288)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(400, 30)
        '
        'Form8
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 322)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label16)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form8"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown11 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown12 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown13 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
