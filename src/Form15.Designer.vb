<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form15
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 250)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1: open the database's folders
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.TextBox1, Me.Label3, Me.TextBox2, Me.Button1})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Text = "Database"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Database"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 50)
        Me.Label2.Text = "End of day folder"
        Me.TextBox1.Location = New System.Drawing.Point(120, 47)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(255, 20)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 80)
        Me.Label3.Text = "Intraday folder"
        Me.TextBox2.Location = New System.Drawing.Point(120, 77)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(255, 20)
        Me.Button1.Location = New System.Drawing.Point(300, 190)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "Open"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabPage2: import a CSV price file
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.TextBox3, Me.Button2, Me.Label5, Me.ComboBox1, Me.Label6, Me.ComboBox2, Me.Label7, Me.ComboBox3, Me.Label8, Me.NumericUpDown1, Me.Label9, Me.TextBox4, Me.Button3})
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Text = "Import CSV"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 17)
        Me.Label4.Text = "CSV file"
        Me.TextBox3.Location = New System.Drawing.Point(120, 14)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(210, 20)
        Me.Button2.Location = New System.Drawing.Point(335, 13)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 22)
        Me.Button2.Text = "..."
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 47)
        Me.Label5.Text = "Separator"
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"Comma ,", "Semicolon ;", "Full stop ."})
        Me.ComboBox1.Location = New System.Drawing.Point(120, 44)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(150, 21)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 77)
        Me.Label6.Text = "Date column"
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Items.AddRange(New Object() {"First", "Third"})
        Me.ComboBox2.Location = New System.Drawing.Point(120, 74)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(150, 21)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 107)
        Me.Label7.Text = "Date, time"
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Items.AddRange(New Object() {"M/d/yyyy, H:mm:ss", "d/M/yyyy, H:mm:ss", "yyyy-M-d, H:mm:ss", "d-M-yyyy, H:mm:ss", "yyyyMMdd, HHmmss", "M/d/yyyy h:mm:ss AM"})
        Me.ComboBox3.Location = New System.Drawing.Point(120, 104)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(150, 21)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 137)
        Me.Label8.Text = "Rows to keep"
        Me.NumericUpDown1.Location = New System.Drawing.Point(120, 135)
        Me.NumericUpDown1.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 167)
        Me.Label9.Text = "Chart name"
        Me.TextBox4.Location = New System.Drawing.Point(120, 164)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(150, 20)
        Me.Button3.Location = New System.Drawing.Point(300, 190)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.Text = "Import"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TabPage3: a CSV price file with custom indicator columns after the volume
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label10, Me.TextBox5, Me.Button4, Me.Label11, Me.ComboBox4, Me.Label12, Me.ComboBox5, Me.Label13, Me.ComboBox6, Me.Label14, Me.NumericUpDown2, Me.Label15, Me.TextBox6, Me.Button5})
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Text = "Custom indicator"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 17)
        Me.Label10.Text = "CSV file"
        Me.TextBox5.Location = New System.Drawing.Point(120, 14)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(210, 20)
        Me.Button4.Location = New System.Drawing.Point(335, 13)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 22)
        Me.Button4.Text = "..."
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(15, 47)
        Me.Label11.Text = "Separator"
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.Items.AddRange(New Object() {"Comma ,", "Semicolon ;", "Full stop ."})
        Me.ComboBox4.Location = New System.Drawing.Point(120, 44)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(150, 21)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 77)
        Me.Label12.Text = "Indicator columns"
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.Items.AddRange(New Object() {"1", "2"})
        Me.ComboBox5.Location = New System.Drawing.Point(120, 74)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(150, 21)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 107)
        Me.Label13.Text = "Date, time"
        Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox6.Items.AddRange(New Object() {"M/d/yyyy, H:mm:ss", "d/M/yyyy, H:mm:ss", "yyyy-M-d, H:mm:ss", "d-M-yyyy, H:mm:ss", "yyyyMMdd, HHmmss", "M/d/yyyy h:mm:ss AM"})
        Me.ComboBox6.Location = New System.Drawing.Point(120, 104)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(150, 21)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 137)
        Me.Label14.Text = "Rows to keep"
        Me.NumericUpDown2.Location = New System.Drawing.Point(120, 135)
        Me.NumericUpDown2.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown2.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 167)
        Me.Label15.Text = "Indicator name"
        Me.TextBox6.Location = New System.Drawing.Point(120, 164)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(150, 20)
        Me.Button5.Location = New System.Drawing.Point(300, 190)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.Text = "Show"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "CSV files|*.csv;*.txt|All files|*.*"
        '
        'Form15
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 274)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form15"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data source"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
