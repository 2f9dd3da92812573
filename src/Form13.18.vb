' Loads the portfolio, watchlist, tradebook and buylist XML files into parallel symbol/name lists
' and their list boxes, deletes one or all tradebook entries, and shows the tradebook as a grid
' with per-trade profit, total P/L and ROI. Every file is filtered by the element tag
' database(numbase), so only entries of the selected database are read or removed. All methods
' share the single _xmlDocument, so each one reloads the file it needs before touching it. The
' table view pairs DataGridView1 with an HTML header from tabletab, whose radio buttons call
' selectTable to switch tables; tabletop = 1 marks that view as visible, and delete paths redraw
' it only then.
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Xml
Imports Newtonsoft.Json

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each list and list box is cleared before reading, so repeated calls never duplicate entries,
    ''' and item i of a list box lines up with index i of its symbol and name lists. A missing file
    ''' or a node without a name or symbol child lands in the Catch, which ends the whole process.
    ''' </summary>
    Function refreshlist()
        Try
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            _xmlDocument.Load("portfolio.xml")
            ' Only elements whose tag equals the selected database name are returned, so other
            ' databases stored in the same file are left out.
            Dim xmlnode = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each xn As XmlNode In xmlnode
                ListBox5.Items.Add(xn("name").InnerText)
                portsymbol.Add(xn("symbol").InnerText)
                portname.Add(xn("name").InnerText)
            Next

            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            Dim xmlnode1 = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each xn As XmlNode In xmlnode1
                ListBox6.Items.Add(xn("name").InnerText)
                watchsymbol.Add(xn("symbol").InnerText)
                watchname.Add(xn("name").InnerText)
            Next

            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            _xmlDocument.Load("tradebook.xml")
            Dim xmlnode2 = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each xn As XmlNode In xmlnode2
                ListBox7.Items.Add(xn("name").InnerText)
                tbook.Add(xn("symbol").InnerText)
                tname.Add(xn("name").InnerText)
            Next

            buylist.Clear()
            buyname.Clear()
            ListBox2.Items.Clear()
            _xmlDocument.Load("buylist.xml")
            Dim xmlnode5 = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each xn As XmlNode In xmlnode5
                ListBox2.Items.Add(xn("name").InnerText)
                buylist.Add(xn("symbol").InnerText)
                buyname.Add(xn("name").InnerText)
            Next

        Catch ex As Exception
            ' End terminates the application at once. buylist.xml is loaded inside the same Try,
            ' so its absence also triggers this message.
            MsgBox("Missing files. Portfolio.xml, watchlist.xml and tradebook.xml are critical files." & vbCrLf & "One or more of these are missing from the program directory." & vbCrLf & "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
            End
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes: it first checks that currentsymbol exists, asks for confirmation, then
    ''' removes the first matching node and saves. Only one node is removed, even if the symbol
    ''' appears more than once.
    ''' </summary>
    Function Deletefromtradebook()
        Dim nodefound As Integer = 0
        Try
            _xmlDocument.Load("tradebook.xml")
            Dim xmlnode = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each xn As XmlNode In xmlnode
                If String.Equals(currentsymbol, xn("symbol").InnerText) = True Then
                    nodefound = 1
                    Exit For
                End If
            Next
            If nodefound = 0 Then
                MsgBox("Stock " & currentname & " not found in your tradebook.", MsgBoxStyle.Exclamation)
                Exit Function
            End If
            ' AbortRetryIgnore (2) plus OkCancel (1) adds up to 3, the YesNoCancel style, so the
            ' dialog shows Yes, No and Cancel; only Yes goes on to the delete.
            Dim result As MsgBoxResult = MsgBox("Do you wish to delete " & currentname & " from tradebook?", MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel)
            If result = MsgBoxResult.No Then
                Exit Function
            End If
            If result = MsgBoxResult.Cancel Then
                Exit Function
            End If
            ' The node list is live, and Exit For right after RemoveChild keeps the loop from
            ' stepping through the shortened list.
            For Each xn As XmlNode In xmlnode
                If String.Equals(currentsymbol, xn("symbol").InnerText) = True Then
                    xn.ParentNode.RemoveChild(xn)
                    _xmlDocument.Save("tradebook.xml")
                    Exit For
                End If
            Next
            ' refreshlist reloads all four files so tbook, tname and ListBox7 match the saved
            ' file; the grid is rebuilt only if it is currently shown.
            refreshlist()
            If tabletop = 1 Then tradebook_table()
            MsgBox(currentname & " removed from tradebook.", vbInformation)
        Catch ex As Exception
            MsgBox("Error deleting this stock from tradebook.", MsgBoxStyle.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Passes the selected database in ListBox4 and the open chart's name and symbol to Form9
    ''' before showing it. It needs a chart open and totalrecords nonzero; any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub ToolStripButton33_Click(sender As Object, e As EventArgs) Handles ToolStripButton33.Click
        Try
            WebBrowser1.Stop()
            If currentsymbol = "" Then
                MsgBox("Please open a chart. Then you can add it to tradebook.", MsgBoxStyle.Information, "Add to tradebook")
                Exit Sub
            End If
            If totalrecords = 0 Then Exit Sub

            Form9.dbase = ListBox4.SelectedItem
            Form9.currentname = currentname
            Form9.currentsymbol = currentsymbol
            Form9.Show()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' When the table is not shown and the open chart's symbol is in the tradebook, only that entry
    ''' is deleted. Otherwise it falls through to deleting every tradebook entry of the current
    ''' database.
    ''' </summary>
    Private Sub ToolStripButton34_Click(sender As Object, e As EventArgs) Handles ToolStripButton34.Click
        Try
            WebBrowser1.Stop()
            If tabletop = 0 Then
                _xmlDocument.Load("tradebook.xml")
                Dim xmlnode0 = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each xn As XmlNode In xmlnode0
                    If String.Equals(currentsymbol, xn("symbol").InnerText) = True Then
                        Deletefromtradebook()
                        Exit Sub
                    Else
                        Continue For
                    End If
                Next
            End If

            If ListBox7.Items.Count = 0 Then
                MsgBox("No stocks found in your tradebook", MsgBoxStyle.Exclamation, "Delete from tradebook")
                Exit Sub
            End If

            Dim result As MsgBoxResult = MsgBox("Do you wish to delete all stocks in tradebook?", MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel)
            If result = MsgBoxResult.No Then
                Exit Sub
            End If
            If result = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            _xmlDocument.Load("tradebook.xml")
            Dim xmlnode = _xmlDocument.GetElementsByTagName(database(numbase))
            ' Removal runs from the last index down. Removing item c - 1 from the live list
            ' shrinks it without shifting lower indexes, so a count of 3 removes items 2, 1 and
            ' then 0.
            Dim c As Integer = xmlnode.Count
            While c > 0
                Dim xn As XmlNode = xmlnode.Item(c - 1)
                xn.ParentNode.RemoveChild(xn)
                _xmlDocument.Save("tradebook.xml")
                c = c - 1
            End While

            ' The lists are cleared directly instead of calling refreshlist, since every entry for
            ' this database is now gone.
            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            If tabletop = 1 Then tradebook_table()
            If charttop = 1 Then ToolStripButton36_Click(Me, e)

        Catch
            MsgBox("Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Ignores the click while BackgroundWorker3 is busy. If the news page is showing, it blanks it
    ''' and sends the split container back before building the table.
    ''' </summary>
    Private Sub ToolStripButton35_Click(sender As Object, e As EventArgs) Handles ToolStripButton35.Click
        Try
            selchart = 0
            fundamental = 0
            WebBrowser1.Stop()
            If BackgroundWorker3.IsBusy Then Exit Sub
            If news = 1 Then
                news = 0
                WebBrowser1.DocumentText = ChartPageBuilder.blankNews(WebBrowser1.Width - 35, WebBrowser1.Height - 75)
                SplitContainer1.SendToBack()
            End If
            tradebook_table()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full page: shared header, styles and scripts, a D3 spinning arc loader, and four
    ''' radio buttons whose checked index is selchart. Changing a radio sends its index to
    ''' selectTable through window.external. The label colour is white when chartcolor = 1. tabcode
    ''' is appended last, and any exception returns Nothing.
    ''' </summary>
    Function tabletab(width As String, height As String)
        Try
            Dim labelcolor As String = "#000"
            If chartcolor = 1 Then labelcolor = "#fff"
            ' width and height are spliced into the script as text. The radio row's left margin is
            ' width / 2 - 150, so a width of 1000 gives 350px. With tau = 3π, the arc's end angle
            ' 0.33 * tau is about 0.99π, close to a half circle.
            Dim wholecode As String = styles.header & styles.mystyle("zoomcode") & "<body> " & scripts.import &
               "
    <script src='https://d3js.org/d3-selection-multi.v1.min.js'></script>
    <script>
      var margin = {top: 20, right: 30, bottom: 30, left: 30},
                width = " & width & " - margin.left - margin.right,
                height = " & height & " - margin.top - margin.bottom - 25;
    
  var svg = d3.select('body').append('svg')
    .attr('width', width + margin.left + margin.right)
    .attr('height', height + margin.top + margin.bottom)
  .append('g')
    .attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');
     
  var canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')'); 
  
  var radius = Math.min(width, height) / 15;
  var tau = 3 * Math.PI;      
  var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0); 

  function spin(selection, duration) {
        selection.transition()
            .ease(d3.easeLinear)
            .duration(duration)
            .attrTween('transform', function() {
                return d3.interpolateString('rotate(0)', 'rotate(360)');
            });

        setTimeout(function() { spin(selection, duration); }, duration);
  }
 
  canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);
    var shapeData = ['Portfolio', 'Watchlist', 'Tradebook', 'Buylist'], 
     j = " & selchart & ";  // Choose portfolio as default
      	// Create the shape selectors
	var form = d3.select('body').append('form').attr('style', 'margin-left:" & width / 2 - 150 & "px;margin-top:25px');

	var labelEnter = form.selectAll('span')
	    .data(shapeData)
	    .enter().append('span');
	
	labelEnter.append('input')
	    .attrs({
	        type: 'radio',
	        class: 'shape',
	        name: 'mode',
	        value: function(d, i) {return i;}
	    })
	    .property('checked', function(d, i) { 
	        return (i===j); 
	    });
	
	 labelEnter.append('label').style('font-size','12px').style('margin-right','15px').style('color','" & labelcolor & "').text(function(d) {return d;}); 
   
     d3.selectAll('input').on('change', selectDataset);

    function selectDataset() {
    	var value = this.value;
    	window.external.selectTable(value);
	}
    </script>
    <div style='padding-top:13px'>" & tabcode & "</body></html>"
            Return wholecode
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Indexes follow the order of the page's radio labels: 0 Portfolio, 1 Watchlist, 2 Tradebook,
    ''' 3 Buylist. Any other value does nothing.
    ''' </summary>
    Function selectTable(num As Integer)
        Try
            Select Case num
                Case 0
                    ToolStripButton27_Click(Me, EventArgs.Empty)
                Case 1
                    ToolStripButton31_Click(Me, EventArgs.Empty)
                Case 2
                    ToolStripButton35_Click(Me, EventArgs.Empty)
                Case 3
                    ToolStripButton43_Click(Me, EventArgs.Empty)
            End Select
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Stops the timers and sets selchart = 2 so the Tradebook radio is checked. It then renders
    ''' the header, brings the grid forward, adds one row per trade, pads with blank rows and writes
    ''' the two summary rows.
    ''' </summary>
    Public Function tradebook_table()
        ' line ends as the trade count + 1. With 3 trades, rows 0–2 hold trades, row 3 stays
        ' blank, and rows 4 and 5 get Total P/L and ROI.
        Dim line As Integer = 1
        Dim total As Integer = 0
        Dim dt1, dt2 As DateTime
        Dim totalpricebuy As Integer = 0
        Dim bprice, sprice, squantity, bquantity, profitpct, tradeprofit As Object
        Dim list As List(Of Stringvalue) = New List(Of Stringvalue)
        Try
            news = 0
            demo = 0
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False
            selchart = 2
            tabControl(3, 1, 0)
            WebBrowser3.DocumentText = tabletab(WebBrowser3.Width - 35, WebBrowser3.Height - 75)

            WebBrowser3.BringToFront()
            Panel13.BringToFront()
            DataGridView1.BringToFront()

            _xmlDocument.Load("tradebook.xml")
            Dim xmlnode = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each xn As XmlNode In xmlnode
                ' Dates are stored as month/day/year. They are reordered so that m/d/yyyy becomes
                ' the string yyyy-m-d before being converted to DateTime.
                Dim date1 As String() = xn("buydate").InnerText.Split("/")
                dt1 = date1(2) & "-" & date1(0) & "-" & date1(1)
                Dim date2 As String() = xn("selldate").InnerText.Split("/")
                dt2 = date2(2) & "-" & date2(0) & "-" & date2(1)
                ' Both the buy day and the sell day count, so a trade bought and sold on the same
                ' day gives 1.
                Dim daysheld As Double = dt2.ToOADate - dt1.ToOADate + 1
                bprice = xn("buyprice").InnerText
                sprice = xn("sellprice").InnerText
                squantity = xn("sellquantity").InnerText
                bquantity = xn("buyquantity").InnerText
                ' The prices are strings held as Object, so the arithmetic is late-bound. For a
                ' buy at 100, a sell at 110 and a sell quantity of 5, this gives 10% and a profit
                ' of 50. Profit uses the sell quantity, while buy cost uses the buy quantity.
                profitpct = Math.Round((((sprice - bprice) / bprice) * 100), 1)
                tradeprofit = Math.Round((sprice - bprice) * squantity, 0)
                total = total + tradeprofit
                totalpricebuy = totalpricebuy + (bprice * bquantity)
                list.Add(New Stringvalue(xn("symbol").InnerText, xn("name").InnerText, xn("buydate").InnerText, bprice, bquantity, xn("selldate").InnerText, sprice, squantity, daysheld, profitpct & "%", tradeprofit))
                line = line + 1
            Next

            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Dim blankrows As Object
            If line * 22 <= Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                blankrows = Math.Max(2, Int((Windows.Forms.Screen.PrimaryScreen.Bounds.Height - (line * 22)) / 22))
            Else
                blankrows = 15
            End If
            Dim blankrow As Integer = 0
            While blankrow < blankrows + 1
                list.Add(New Stringvalue(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", " "))
                blankrow += 1
            End While

            DataGridView1.DataSource = list

            DataGridView1.CurrentCell.Selected = False
            DataGridView1.Rows(line).Cells(9).Value = "Total P/L"
            DataGridView1.Rows(line).Cells(10).Value = total & ""
            DataGridView1.Rows(line + 1).Cells(9).Value = "ROI"
            ' With no trades, total and totalpricebuy are both 0, and the / division gives NaN
            ' rather than raising an error.
            DataGridView1.Rows(line + 1).Cells(10).Value = Math.Round((total / totalpricebuy) * 100, 1) & "%"
            Dim Font1 As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            DataGridView1.Rows(line).Cells(9).Style.Font = Font1
            DataGridView1.Rows(line).Cells(10).Style.Font = Font1
            DataGridView1.Rows(line + 1).Cells(9).Style.Font = Font1
            DataGridView1.Rows(line + 1).Cells(10).Style.Font = Font1

            ' Columns 0–1 and 8–10 are locked and 2–7 are editable, which keeps the summary labels
            ' written to cells 9 and 10 from being edited.
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = False
            DataGridView1.Columns(3).ReadOnly = False
            DataGridView1.Columns(4).ReadOnly = False
            DataGridView1.Columns(5).ReadOnly = False
            DataGridView1.Columns(6).ReadOnly = False
            DataGridView1.Columns(7).ReadOnly = False
            DataGridView1.Columns(8).ReadOnly = True
            DataGridView1.Columns(9).ReadOnly = True
            DataGridView1.Columns(10).ReadOnly = True

            ' Pins the last four columns to their positions in case the display order differs.
            DataGridView1.Columns(7).DisplayIndex = 7
            DataGridView1.Columns(8).DisplayIndex = 8
            DataGridView1.Columns(9).DisplayIndex = 9
            DataGridView1.Columns(10).DisplayIndex = 10

            Dim k As Integer = 0
            ' Only trade rows 0 to line - 2 are coloured, so the blank padding and summary rows
            ' keep the default style. A negative profit in cell 10 gives a red tint; zero or more
            ' gives green.
            While k < line - 1
                If DataGridView1.Rows(k).Cells(10).Value < 0 Then
                    DataGridView1.Rows(k).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                ElseIf DataGridView1.Rows(k).Cells(10).Value >= 0 Then
                    DataGridView1.Rows(k).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                End If
                k = k + 1
            End While

            ' Records the table as the visible view with the tradebook as its file; the delete
            ' handlers check tabletop.
            filename = "tradebook.xml"
            tabletop = 1
            charttop = 0
            clearselect()
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
            tabletop = 1
            charttop = 0
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Function

End Class
