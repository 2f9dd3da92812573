''' <summary>
''' Builds HTML strings for the embedded browser, which call back into the host form through
''' window.external. Values from Form13 and the chart modules are pasted into script text as they
''' are, so they must already be valid JavaScript there. Only the display symbols and names in
''' multiplecharts go through JsText.
''' </summary>
Module ChartPageBuilder

    ''' <summary>
    ''' Returns the chart page for one of five exact codes. String.Equals here is ordinal and
    ''' case-sensitive. Any other code falls through every branch and returns Nothing.
    ''' </summary>
    Public Function gethtml(ByVal mycode As String)
        ' Each branch is reached only by an exact match and returns at once, so one call builds at
        ' most one page. In this branch and the zoom branch, the parts after '<script>' are joined
        ' with no separators in a fixed order: Form13's JSON, canvas setup, data parsing, the call
        ' string, the functions, and then styles.footer. Each part must therefore end where the
        ' next one can begin as a new script statement. No closing script tag is added in this
        ' branch; the end of the page comes entirely from styles.footer.
        If String.Equals(mycode, "candlecode") Then
            ' Three <br> tags open the body. scrollcandlecode uses four, and the indicator pages
            ' use a div padded by 30px instead, so the chart's vertical offset differs between
            ' these page kinds.
            Dim htmlstring = styles.header & styles.mystyle(mycode) & ("<body><br><br><br>")

            Dim chartstring As String
            ' mycode is passed unchanged to every part builder, so canvas, parsedata,
            ' ChartScriptBuilder and functions each emit their candlecode variant. The style is
            ' chosen with the same code.
            chartstring = htmlstring & scripts.import & vbNewLine & "<script>" & Form13.GetJsonString() & canvas.setcanvas(mycode) & parsedata.getdata(mycode) & ChartScriptBuilder.callstring(mycode) & functions.callfn(mycode) & styles.footer

            Return chartstring

        ElseIf String.Equals(mycode, "zoomcode") Then
            ' Built exactly like candlecode except for two things. The style, canvas, parsing,
            ' call and function parts all receive "zoomcode", and four spaces come before the
            ' script tag.
            Dim htmlstring = styles.header & styles.mystyle(mycode) & ("<body><br><br><br>")

            Dim chartstring As String
            chartstring = htmlstring & scripts.import & vbNewLine & "    <script>" & Form13.GetJsonString() & canvas.setcanvas(mycode) & parsedata.getdata(mycode) & ChartScriptBuilder.callstring(mycode) & functions.callfn(mycode) & styles.footer

            Return chartstring

        ElseIf String.Equals(mycode, "scrollcandlecode") Then

            Dim chartstring As String
            Dim data As String
            ' Below 90 entries in ichart.countlist(0), the regular JSON is embedded; from 90 on,
            ' the full JSON string is used.
            If ichart.countlist(0) < 90 Then
                ' For example, a first count of 89 embeds GetJsonString and a count of 90 embeds
                ' GetfullJsonString. Only element 0 of ichart.countlist is checked; the other
                ' entries play no part in the choice.
                data = Form13.GetJsonString()
            Else
                data = Form13.GetfullJsonString()
            End If

            ' This branch uses the candlecode style, closes the script element itself and appends
            ' the tab menu.
            chartstring = styles.header & styles.mystyle("candlecode") & "<body><br><br><br><br>" & scripts.import & vbNewLine & "<script>" & data & canvas.setcanvas(mycode) & parsedata.getdata(mycode) & ChartScriptBuilder.callstring(mycode) & functions.callfn(mycode) & "</script></div>" & Form13.tabcode & "</body></html>"

            ' Unlike candlecode and zoomcode, this page does not use styles.footer. It ends with
            ' its own closing tags after Form13.tabcode, so the tab menu always follows the chart.
            Return chartstring


        ElseIf String.Equals(mycode, "oneindicatorcode") Then
            ' The link colour is kept in two forms. genlink has no hash and goes into the font
            ' color attribute. genlink2 has the hash and goes into the CSS border rule, so both
            ' must change together when the colours are edited.
            Dim genlink, returnstring As String
            Dim genlink2 As String
            Dim footer1 As String
            genlink = "00AA00"
            genlink2 = "#00AA00"
            ' Link colours are green by default and blue when chartcolor is 0.
            If Form13.chartcolor = 0 Then
                genlink = "blue"
                genlink2 = "blue"
            End If

            ' verify.active must be exactly 1 for the shared styles.footer1 text to be chosen. 0
            ' or any other value builds the Demo link text below.
            If verify.active = 1 Then

                footer1 = styles.footer1

            Else

                ' The Demo link is placed from the browser control's current size. A 900×600
                ' WebBrowser2 puts it at left 855px, top 575px. Clicking it calls
                ' window.external.showdemo().
                footer1 = "</script></div><a href onclick='window.external.showdemo()'><div style='border-bottom: 1px solid " & genlink2 & "; position: absolute; left: " & Form13.WebBrowser2.Width - 45 & "px; top: " & Form13.WebBrowser2.Height - 25 & "px'><font size='2' color='" & genlink & "'>Demo</font></div></a></body></html>"

            End If

            ' One- and two-indicator pages always embed the full JSON, whatever the record count.
            ' They differ only in the code passed to the part builders.
            returnstring = styles.header & styles.mystyle("candlecode") & _
            "<body><div style='padding-top:30px'>" & scripts.import & vbNewLine & "<script>" & Form13.GetfullJsonString() & canvas.setcanvas(mycode) & parsedata.getdata(mycode) & ChartScriptBuilder.callstring(mycode) & functions.callfn(mycode) & _
            "</script></div>" & Form13.tabcode & "</body></html>"

            ' The returned page ends with Form13.tabcode followed by the closing body and html
            ' tags, the same as the two-indicator page.
            Return returnstring

        ElseIf String.Equals(mycode, "twoindicatorcode") Then
            ' Mirrors the one-indicator branch step for step. genlink3 here plays the role that
            ' genlink plays there, without the hash, for the font colour.
            Dim returnstring As String
            Dim genlink3 As String = "00AA00"
            Dim genlink2 As String = "#00AA00"
            Dim footer2 As String
            If Form13.chartcolor = 0 Then
                genlink3 = "blue"
                genlink2 = "blue"
            End If

            ' The same verify.active test as in the one-indicator branch: only the exact value 1
            ' selects styles.footer1.
            If verify.active = 1 Then

                footer2 = styles.footer1

            Else

                ' The same Demo link as in the one-indicator branch, with the same offsets from
                ' WebBrowser2's current size and the same window.external.showdemo() callback.
                footer2 = "</script></div><a href onclick='window.external.showdemo()'><div style='border-bottom: 1px solid " & genlink2 & "; position: absolute; left: " & Form13.WebBrowser2.Width - 45 & "px; top: " & Form13.WebBrowser2.Height - 25 & "px'><font size='2' color='" & genlink3 & "'>Demo</font></div></a></body></html>"

            End If

            ' Same as oneindicatorcode except for the code passed on.
            returnstring = styles.header & styles.mystyle("candlecode") & _
            "<body><div style='padding-top:30px'>" & scripts.import & vbNewLine & "<script>" & Form13.GetfullJsonString() & canvas.setcanvas(mycode) & parsedata.getdata(mycode) & ChartScriptBuilder.callstring(mycode) & functions.callfn(mycode) & _
            "</script></div>" & Form13.tabcode & "</body></html>"

            ' Returns the page built above. If mycode matched none of the five branches, execution
            ' skips to End If and the function returns Nothing.
            Return returnstring

        End If
    End Function

    ''' <summary>
    ''' Returns a standalone spinner page with D3 inlined from resources. width and height are
    ''' pasted into the script as bare literals, so they must be numeric text. color 1 gives a light
    ''' arc on a dark background; any other value gives a dark arc on the default background. Both
    ''' pages are built on every call. Exceptions are swallowed and Nothing is returned.
    ''' </summary>
    Public Function loading(ByVal width As String, ByVal height As String, Optional ByVal color As Integer = 0)
        ' The spinner works the same way in both pages. spin starts a 1500 ms linear transition
        ' from rotate(0) to rotate(360), and setTimeout starts it again after the same 1500 ms.
        ' Each turn restarts from 0, so the arc keeps turning for as long as the page is shown.
        ' Translating the group to half the width and half the height centres the arc in the svg.
        Try
            ' The radius is a fifteenth of the smaller side, and the ring runs from 0.7 to 0.9 of
            ' it. For example, 600×400 gives radius 26.7 and a ring from 18.7 to 24px. tau is 3π,
            ' so endAngle 0.33 × tau ≈ 0.99π draws just under half a circle.
            Dim chartstring As String = "<!DOCTYPE html><meta charset='utf-8'><meta http-equiv='cache-control' content='no-cache'>" & vbCr & vbLf &
            "<body>" & vbCr & vbLf &
            "<script>" & My.Resources.d3_v4_min & "</script>" & vbCr & vbLf &
            "<script>" & vbCr & vbLf & vbCr & vbLf &
            "    var width = " & width & "," & vbCr & vbLf &
            "        height = " & height & ";" & vbCr & vbLf & vbCr & vbLf &
            "    var radius = Math.min(width, height) / 15;" & vbCr & vbLf &
            "    var tau = 3 * Math.PI;   " & vbCr & vbLf &
            "   " & vbCr & vbLf &
            "    var arc = d3.arc()" & vbCr & vbLf &
            "            .innerRadius(radius*0.7)" & vbCr & vbLf &
            "            .outerRadius(radius*0.9)" & vbCr & vbLf &
            "            .startAngle(0);" & vbCr & vbLf & vbCr & vbLf &
            "    var svg = d3.select('body').append('svg').attr('width', width).attr('height', height).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')');" & vbCr & vbLf & vbCr & vbLf &
            "    var background = svg.append('path')" & vbCr & vbLf &
            "             .datum({endAngle: 0.33*tau})" & vbCr & vbLf &
            "            .style('fill', '#4D4D4D')" & vbCr & vbLf &
            "            .attr('d', arc)" & vbCr & vbLf &
            "            .call(spin, 1500);" & vbCr & vbLf &
            "            " & vbCr & vbLf &
            "    function spin(selection, duration) {" & vbCr & vbLf &
            "        selection.transition()" & vbCr & vbLf &
            "            .ease(d3.easeLinear)" & vbCr & vbLf &
            "            .duration(duration)" & vbCr & vbLf &
            "            .attrTween('transform', function() {" & vbCr & vbLf &
            "                return d3.interpolateString('rotate(0)', 'rotate(360)');" & vbCr & vbLf &
            "            });" & vbCr & vbLf & vbCr & vbLf &
            "        setTimeout(function() { spin(selection, duration); }, duration);" & vbCr & vbLf &
            "    }" & vbCr & vbLf & vbCr & vbLf &
            "</script></body></html>"

            ' Differs from chartstring only in the dark body background #292929, the light arc
            ' fill #DDDDDD and one fewer blank line after the svg setup. Any change to the spinner
            ' script must be made in both strings to keep the two pages matched.
            Dim chartstring1 As String = "<!DOCTYPE html><meta charset='utf-8'><meta http-equiv='cache-control' content='no-cache'>" & vbCr & vbLf &
           "<body bgcolor='#292929'>" & vbCr & vbLf &
           "<script>" & My.Resources.d3_v4_min & "</script>" & vbCr & vbLf &
           "<script>" & vbCr & vbLf & vbCr & vbLf &
           "    var width = " & width & "," & vbCr & vbLf &
           "        height = " & height & ";" & vbCr & vbLf & vbCr & vbLf &
           "    var radius = Math.min(width, height) / 15;" & vbCr & vbLf &
           "    var tau = 3 * Math.PI;   " & vbCr & vbLf &
           "   " & vbCr & vbLf &
           "    var arc = d3.arc()" & vbCr & vbLf &
           "            .innerRadius(radius*0.7)" & vbCr & vbLf &
           "            .outerRadius(radius*0.9)" & vbCr & vbLf &
           "            .startAngle(0);" & vbCr & vbLf & vbCr & vbLf &
           "    var svg = d3.select('body').append('svg').attr('width', width).attr('height', height).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')');" & vbCr & vbLf &
           "    var background = svg.append('path')" & vbCr & vbLf &
           "             .datum({endAngle: 0.33*tau})" & vbCr & vbLf &
           "            .style('fill', '#DDDDDD')" & vbCr & vbLf &
           "            .attr('d', arc)" & vbCr & vbLf &
           "            .call(spin, 1500);" & vbCr & vbLf &
           "            " & vbCr & vbLf &
           "    function spin(selection, duration) {" & vbCr & vbLf &
           "        selection.transition()" & vbCr & vbLf &
           "            .ease(d3.easeLinear)" & vbCr & vbLf &
           "            .duration(duration)" & vbCr & vbLf &
           "            .attrTween('transform', function() {" & vbCr & vbLf &
           "                return d3.interpolateString('rotate(0)', 'rotate(360)');" & vbCr & vbLf &
           "            });" & vbCr & vbLf & vbCr & vbLf &
           "        setTimeout(function() { spin(selection, duration); }, duration);" & vbCr & vbLf &
           "    }" & vbCr & vbLf & vbCr & vbLf &
           "</script></body></html>"


            ' The function has no As clause, so its declared result type is Object. Callers
            ' receive one of these two strings, or Nothing if building either string threw.
            If color = 1 Then
                Return chartstring1
            Else
                Return chartstring
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the four-chart page. Chart 1 always comes from splitchart1; charts 2 to 4 appear only
    ''' when their source has entries. Any exception is swallowed and Nothing is returned.
    ''' </summary>
    Public Function multiplecharts(ByVal width As String, ByVal height As String, Optional ByVal message As Integer = 0)
        ' Errors are handled in two places. A .NET exception while the page text is built ends in
        ' the empty Catch, and the function returns Nothing. A script error inside the browser is
        ' caught by the page's window.onerror. It draws "Not enough data points" and "Please
        ' change selected time period." in a fresh svg and returns true, which suppresses the
        ' browser's error dialog.
        Try
            ' All of these are assigned below before zoomcode is built. The date strings and
            ' tickcode are pasted into quoted JavaScript or into call chains, so they must stay
            ' valid in the place where they land.
            Dim chart2call, chart3call, chart4call, chart2data, chart3data, chart4data, symbolsuffix, tickcode, dateformat, annotationformat, annotationwidth As String
            ' stylecode only selects the page style through styles.mystyle. Every chart part on
            ' this page is written inline instead of being taken from canvas, parsedata or
            ' functions.
            Dim stylecode = "zoomcode"
            ' candlestickcode is pasted as the first statement of draw(). draw() runs once after
            ' each splitchart has set its domains, and again from zoomed() on every zoom or pan.
            ' zoomed() rescales the y axes and plots from the event transform and sets the
            ' financetime zoomable domain from zoomableInit, the copy taken after the first draw.
            Dim candlestickcode = ""

            ' Intraday dates carry a clock time. Both the parse format and the top annotation need
            ' it, so the annotation box widens from 65 to 95px. The axis itself shows only hours
            ' and minutes.
            If String.Equals(Form13.pdata, "Intraday") Then
                ' pdata must equal "Intraday" exactly; any other text, even in another letter
                ' case, gets the daily formats. The intraday format puts a dot between minutes and
                ' seconds, in %I:%M.%S. The Date text in the data must use that dot too, or
                ' d3.timeParse returns null for the row.
                dateformat = "%d-%b-%Y %I:%M.%S %p"
                ' tickcode is pasted directly after d3.axisBottom(x) and d3.axisTop(x), so it must
                ' begin with a dot. Intraday gets six ticks labelled hour:minute; daily gets four
                ' ticks with the default format.
                tickcode = ".ticks(6).tickFormat(d3.timeFormat('%I:%M'))"
                annotationformat = "%d-%b %I:%M.%S %p"
                ' annotationwidth is pasted into .width() as a bare number, so it must stay
                ' numeric text.
                annotationwidth = "95"
            Else
                ' This daily format must match the daily Date text in the JSON, for example a
                ' two-digit day, a short month name and a four-digit year separated by single
                ' spaces.
                dateformat = "%d %b %Y"
                tickcode = ".ticks(4)"
                annotationformat = "%d %b %Y"
                annotationwidth = "65"
            End If

            ' Both branches give "_T", so the trade data variable name does not depend on
            ' peakdetect.
            If Form13.peakdetect = 1 Then
                symbolsuffix = "_T"
            Else
                symbolsuffix = "_T"
            End If

            ' With these empty defaults, a quadrant whose source has no entries adds nothing to
            ' the data block and no call to the script, so the page still loads with fewer charts.
            chart2call = ""
            chart3call = ""
            chart4call = ""
            chart2data = ""
            chart3data = ""
            chart4data = ""

            ' Each splitchart call receives these arguments in order. First the display symbol:
            ' the caret is removed and only the text before the first dot is kept, so BRK-B.L
            ' shows as BRK-B; JsText escapes it. Then the escaped name, the unquoted data
            ' variable, and half the width and half the height by integer division (width "1201"
            ' gives 600). Then totalrecords and the quadrant number, finalclose, and the trade
            ' variable. The quadrant number decides where the spinner group is offset: 1 to the
            ' lower right of the plot, 2 below at the left, 3 above at the right, 4 above at the
            ' left.
            If splitchart2.countlist() > 0 Then
                ' The JSON, trade data and support data are joined unchanged and placed in the
                ' page-level script next to splitchart1's data. Each of the three strings must
                ' therefore be complete JavaScript on its own. Inside splitchart, trade entries
                ' are skipped from the front until one is dated on or after the first plotted row,
                ' so arrows before the shown range are dropped.
                chart2data = splitchart2.GetJsonString() & splitchart2.tradedata & splitchart2.supportdata
                ' This turns a symbol into a JavaScript identifier. Spaces, ampersands, dots and
                ' carets are removed, hyphens become underscores, and "D" is prefixed so a symbol
                ' starting with a digit still gives a legal name. For example, BRK-B.L becomes
                ' DBRK_BL and its trade data DBRK_BL_T. These names are written into the script
                ' unquoted, so they must equal the variable names declared by GetJsonString and
                ' tradedata.
                Dim newsym2 As String = splitchart2.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & symbolsuffix
                ' The call is emitted only when the combined data text is longer than 20
                ' characters; otherwise this quadrant stays empty.
                If chart2data.Length > 20 Then
                    ' The arguments, in order, are:
                    chart2call = "splitchart('" & JsText(splitchart2.currentsymbol.Replace("^", "").Split(".")(0)) & "', '" & JsText(splitchart2.currentname) & "', " & splitchart2.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & ", " & width \ 2 & ", " & height \ 2 & ", '" & splitchart2.totalrecords & "', 2, '" & splitchart2.finalclose & "', " & newsym2 & ");"
                End If
            End If

            ' Chart 3 repeats chart 2's steps with splitchart3. The identifier rules, the
            ' 20-character length check and the argument order are the same; only the quadrant
            ' number differs.
            If splitchart3.countlist() > 0 Then
                chart3data = splitchart3.GetJsonString() & splitchart3.tradedata & splitchart3.supportdata
                Dim newsym3 As String = splitchart3.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & symbolsuffix
                If chart3data.Length > 20 Then
                    ' Same argument layout as chart 2, placed in quadrant 3.
                    chart3call = "splitchart('" & JsText(splitchart3.currentsymbol.Replace("^", "").Split(".")(0)) & "', '" & JsText(splitchart3.currentname) & "', " & splitchart3.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & ", " & width \ 2 & ", " & height \ 2 & ", '" & splitchart3.totalrecords & "', 3, '" & splitchart3.finalclose & "', " & newsym3 & ");"
                End If
            End If

            ' Chart 4 follows the same steps with splitchart4. Each quadrant is tested on its own,
            ' so chart 4 can appear while chart 3 is empty, and its call is then emitted after an
            ' empty line.
            If splitchart4.countlist() > 0 Then
                chart4data = splitchart4.GetJsonString() & splitchart4.tradedata & splitchart4.supportdata
                Dim newsym4 As String = splitchart4.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & symbolsuffix
                If chart4data.Length > 20 Then
                    ' Same argument layout as chart 2, placed in quadrant 4.
                    chart4call = "splitchart('" & JsText(splitchart4.currentsymbol.Replace("^", "").Split(".")(0)) & "', '" & JsText(splitchart4.currentname) & "', " & splitchart4.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & ", " & width \ 2 & ", " & height \ 2 & ", '" & splitchart4.totalrecords & "', 4, '" & splitchart4.finalclose & "', " & newsym4 & ");"
                End If
            End If

            ' This selects the price series that draw() renders on every zoom. Any other charttype
            ' leaves the string empty, so only volume, axes, annotations and trade arrows appear.
            ' Heikin-Ashi values are recomputed from data on each draw.
            If Form13.charttype = "Candle" Then
                ' The candlestick plot takes no datum here, because splitchart binds data to
                ' g.candlestick once when it loads. The line, OHLC and Heikin-Ashi groups are
                ' bound to data again on every draw instead.
                candlestickcode = "svg.select('g.candlestick').call(candlestick);"
            ElseIf Form13.charttype = "Line" Then
                candlestickcode = "svg.selectAll('g.close').datum(data).attr('clip-path', 'url(#clip)').call(close);"
            ElseIf Form13.charttype = "Ohlc" Then
                candlestickcode = "svg.selectAll('g.ohlc').datum(data).attr('clip-path', 'url(#clip)').call(ohlc);"
            ElseIf Form13.charttype = "Heikin" Then
                ' The two statements are joined with a carriage return and line feed so that they
                ' land on separate lines inside draw(). Both run on every draw.
                candlestickcode = "var heikinashiData = heikinashiIndicator(data);" & vbCr & vbLf & "        svg.selectAll('g.heikinashi').datum(heikinashiData).attr('clip-path', 'url(#clip)').call(heikinashi);"
            End If

            ' Everything from here to the closing tag is one script element. parseDate is declared
            ' once at page level and shared by every splitchart call, because the copy inside
            ' splitchart is commented out. To change the date format, change dateformat above. It
            ' must match the Date text in the embedded JSON.
            Dim zoomcode As String = styles.header & styles.mystyle(stylecode) & "<body><br><br><br>" & _
            scripts.import & "<script>" & splitchart1.GetJsonString() & "var parseDate = d3.timeParse('" & dateformat & "');" & splitchart1.tradedata & splitchart1.supportdata & chart2data & chart3data & chart4data & vbNewLine & vbCr & vbLf & _
            "    window.onerror = function (message, url, line, column, error) {" & vbCr & vbLf & _
            "     var margin = {top: 20, right: 40, bottom: 20, left: 55}," & vbCr & vbLf & _
            "        margin2 = {top: 420, right: 40, bottom: 20, left: 0}," & vbCr & vbLf & _
            "        width = " & width & " - margin.left - margin.right," & vbCr & vbLf & _
            "        height = " & height & " - margin.top - margin.bottom;" & vbCr & vbLf & _
            "        var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbCr & vbLf & _
            "        svg.append('text').style('font-size', '20px').style('opacity', '0.5').attr('x', width/2).attr('y', height/2).text('Not enough data points to plot this chart.').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle');" & vbCr & vbLf & _
            "        svg.append('text').style('font-size', '20px').style('opacity', '0.5').attr('x', width/2).attr('y', height/2*1.08).text('Please change selected time period.').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle');" & vbCr & vbLf & _
            "        var suppressErrorAlert = true;" & vbCr & vbLf & _
            "        return suppressErrorAlert;" & vbCr & vbLf & _
            "    }" & vbCr & vbLf & vbCr & vbLf & _
            "    var canvas;" & vbCr & vbLf & _
            "    function splitchart(stock, name, symbol, fullWidth, fullHeight, totalRecords, spinner, finalclose, tradedata) {" & vbCr & vbLf & _
            "        var margin = {top: 20, right: 30, bottom: 30, left: 30}," & vbCr & vbLf & _
            "                width = fullWidth - margin.left - margin.right," & vbCr & vbLf & _
            "                height = fullHeight - margin.top - margin.bottom," & vbCr & vbLf & _
            "                volumeHeight = fullHeight*.25;" & vbCr & vbLf & vbCr & vbLf & _
            "    //var parseDate = d3.timeParse('" & dateformat & "');" & vbCr & vbLf & vbCr & vbLf & _
            "    var x = techan.scale.financetime().range([0, width]);" & vbCr & vbLf & vbCr & vbLf & _
            "    var y = d3.scaleLinear().range([height, 0]);" & vbCr & vbLf & vbCr & vbLf & _
            "    var zoom = d3.zoom().on('zoom', zoomed);" & vbCr & vbLf & vbCr & vbLf & _
            "    var zoomableInit;" & vbCr & vbLf & vbCr & vbLf & _
            "    var candlestick = techan.plot.candlestick().xScale(x).yScale(y);" & vbCr & vbLf & vbCr & vbLf & _
            "    var close = techan.plot.close().xScale(x).yScale(y);" & vbCr & vbLf & vbCr & vbLf & _
            "    var ohlc = techan.plot.ohlc().xScale(x).yScale(y);" & vbCr & vbLf & vbCr & vbLf & _
            "    var heikinashi = techan.plot.heikinashi().xScale(x).yScale(y);" & vbCr & vbLf & vbCr & vbLf & _
            "    var heikinashiIndicator = techan.indicator.heikinashi();" & vbCr & vbLf & _
            "    " & vbCr & vbLf & _
            "    var yVolume = d3.scaleLinear().range([y(0), y(0.2)]);" & vbCr & vbLf & _
            "    " & vbCr & vbLf & _
            "    var volume = techan.plot.volume().accessor(candlestick.accessor()).xScale(x).yScale(yVolume);" & vbCr & vbLf & _
            "                 " & vbCr & vbLf & _
            "    var volumeAxis = d3.axisRight(yVolume).ticks(3).tickFormat(d3.format(',.3s'));" & vbCr & vbLf & _
            "            " & vbCr & vbLf & _
            "    var volumeAnnotation = techan.plot.axisannotation().axis(volumeAxis).orient('right').width(35);      " & vbCr & vbLf & vbCr & vbLf & _
            "    var xAxis = d3.axisBottom(x)" & tickcode & ";" & vbCr & vbLf & _
            "    " & vbCr & vbLf & _
            "    var xTopAxis = d3.axisTop(x)" & tickcode & ";" & vbCr & vbLf & vbCr & vbLf & _
            "    var yAxis = d3.axisLeft(y).ticks(4);" & vbCr & vbLf & _
            "    " & vbCr & vbLf & _
            "    var yRightAxis = d3.axisRight(y).ticks(4);" & vbCr & vbLf & vbCr & vbLf & _
            "    var ohlcRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]);   " & vbCr & vbLf & _
            "    " & vbCr & vbLf & _
            "    var timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('" & annotationformat & "')).width(" & annotationwidth & ");    " & vbCr & vbLf & _
            "    " & vbCr & vbLf & _
            "    var tradearrow = techan.plot.tradearrow().xScale(x).yScale(y).orient(function(d) { if (d.type == 'buy') {return 'up'} else if (d.type == 'sell') {return 'down'} else if (d.type == 'hold') {return 'up'}});  " & vbCr & vbLf & vbCr & vbLf & _
            "    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbCr & vbLf & vbCr & vbLf & _
            "    var spinleft, spintop, swidth, sheight;" & vbCr & vbLf & _
            "    var radius = Math.min(width, height) / 15;" & vbCr & vbLf & _
            "    var tau = 3 * Math.PI;      " & vbCr & vbLf & _
            "    var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0);" & vbCr & vbLf & _
            "    if (spinner == 1) {" & vbCr & vbLf & _
            "    swidth = width + margin.left; sheight = height + margin.top + 5;}" & vbCr & vbLf & _
            "    else if (spinner == 2) {" & vbCr & vbLf & _
            "    swidth = 0; sheight = height + margin.top + 5;}" & vbCr & vbLf & _
            "    else if (spinner == 3) {" & vbCr & vbLf & _
            "    swidth = width + margin.left; sheight = -margin.top - 5;}" & vbCr & vbLf & _
            "    else if (spinner == 4) {" & vbCr & vbLf & _
            "    swidth = -margin.left; sheight = -margin.top - 5;}" & vbCr & vbLf & _
            "    spinleft = swidth;" & vbCr & vbLf & _
            "    spintop = sheight;" & vbCr & vbLf & vbCr & vbLf & _
            "    canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + spinleft + ',' + spintop + ')'); " & vbCr & vbLf & vbCr & vbLf & _
            "    svg.append('clipPath').attr('id', 'clip').append('rect').attr('x', 0).attr('y', y(1)).attr('width', width).attr('height', y(0) - y(1));" & vbCr & vbLf & vbCr & vbLf & _
            "    svg.append('g').attr('class', 'candlestick').attr('clip-path', 'url(#clip)');" & vbCr & vbLf & vbCr & vbLf & _
            "    svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height + ')');" & vbCr & vbLf & vbCr & vbLf & _
            "    svg.append('g').attr('class', 'y axis');            " & vbCr & vbLf & vbCr & vbLf & _
            "    svg.append('text').attr('x', 5).attr('y', 15).text(name);   " & vbCr & vbLf & vbCr & vbLf & _
            "    svg.append('rect').attr('class', 'pane').attr('width', width).attr('height', height).call(zoom);" & vbCr & vbLf & vbCr & vbLf & _
            "                    var accessor = candlestick.accessor();" & vbCr & vbLf & _
            "                    var splitStart = Math.round(totalRecords * " & Form13.splitstart & " / 100);" & vbCr & vbLf & vbCr & vbLf & _
            "                    var data = symbol.slice(splitStart, totalRecords).map(function(d) {" & vbCr & vbLf & _
            "                        return {" & vbCr & vbLf & _
            "                            id: +d.ID," & vbCr & vbLf & _
            "                            date: parseDate(d.Date)," & vbCr & vbLf & _
            "                            open: +d.Open," & vbCr & vbLf & _
            "                            high: +d.High," & vbCr & vbLf & _
            "                            low: +d.Low," & vbCr & vbLf & _
            "                            close: +d.Close," & vbCr & vbLf & _
            "                            volume: +d.Volume" & vbCr & vbLf & _
            "                        };" & vbCr & vbLf & _
            "                    }).sort(function(a, b) { return d3.ascending(accessor.d(a), accessor.d(b)); });" & vbCr & vbLf & vbCr & vbLf & _
            "                    x.domain(data.map(accessor.d));" & vbCr & vbLf & _
            "                    y.domain(techan.scale.plot.ohlc(data, accessor).domain());" & vbCr & vbLf & _
            "                    yVolume.domain(techan.scale.plot.volume(data).domain());" & vbCr & vbLf & vbCr & vbLf & _
            "        svg.select('g.candlestick').datum(data);" & vbCr & vbLf & _
            "        svg.append('g').datum(data).attr('class', 'volume').attr('clip-path', 'url(#clip)').call(volume);" & vbCr & vbLf & _
            "        svg.append('g').attr('class', 'volume axis').call(volumeAxis);" & vbCr & vbLf & _
            "        var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);" & vbCr & vbLf & _
            "        svg.append('g').attr('class', 'close');" & vbCr & vbLf & _
            "        svg.append('g').attr('class', 'ohlc');" & vbCr & vbLf & _
            "        svg.append('g').attr('class', 'heikinashi');" & vbCr & vbLf & _
            "        svg.append('g').attr('class', 'tradearrow').attr('clip-path', 'url(#clip)');" & vbCr & vbLf & _
            "        var p = 0;" & vbCr & vbLf & _
            "        while (p < tradedata.length){" & vbCr & vbLf & _
            "        if (data[0].date <= tradedata[p].date){break;}" & vbCr & vbLf & _
            "        p++;}" & vbCr & vbLf & _
            "        tradedata = tradedata.slice(p);" & vbCr & vbLf & _
            "        var lastdate = svg.append('g').attr('class', 'x annotation top').datum([{value: x.domain()[d3.max(data, function(d) {return d.id;}) - d3.min(data, function(d) {return d.id;})]}]);" & vbCr & vbLf & _
            "        var lastclose = svg.append('g').attr('class', 'y annotation right').datum([{value: finalclose}]);" & vbCr & vbLf & _
            "        if(width > 250){" & vbCr & vbLf & _
            "        svg.append('text').text(stock).attr('y','50%').attr('x',width * 0.5).style('fill', 'grey').style('font-size', '25px').style('opacity', '0.2').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle');}" & vbCr & vbLf & _
            "        var message = " & message & vbCr & vbLf & _
            "        if (message == 1){" & vbCr & vbLf & _
            "        svg.append('text').style('font-size','12px').attr('x', 5*width/4).attr('y', height/2).text('To add charts, type in the textbox to the right.');" & vbCr & vbLf & _
            "        svg.append('text').style('font-size','12px').attr('x', 5*width/4).attr('y', 15+height/2).text('Use the arrows above to zoom & pan the chart.');}" & vbCr & vbLf & _
            "        var yrscale = svg.append('g')" & vbCr & vbLf & _
            "                .attr('class', 'y axis')" & vbCr & vbLf & _
            "                .attr('transform', 'translate(' + width + ',0)')" & vbCr & vbLf & _
            "                .call(yRightAxis);   " & vbCr & vbLf & vbCr & vbLf & _
            "        draw();       " & vbCr & vbLf & _
            "        zoomableInit = x.zoomable().clamp(true).copy();" & vbCr & vbLf & vbCr & vbLf & _
            "    function zoomed() {" & vbCr & vbLf & _
            "        var rescaledY = d3.event.transform.rescaleY(y);" & vbCr & vbLf & _
            "        yAxis.scale(rescaledY);" & vbCr & vbLf & _
            "        yRightAxis.scale(rescaledY);" & vbCr & vbLf & _
            "        candlestick.yScale(rescaledY);" & vbCr & vbLf & _
            "        close.yScale(rescaledY);" & vbCr & vbLf & _
            "        ohlc.yScale(rescaledY);" & vbCr & vbLf & _
            "        tradearrow.yScale(rescaledY);" & vbCr & vbLf & _
            "        heikinashi.yScale(rescaledY);" & vbCr & vbLf & _
            "        // Emulates D3 behaviour, required for financetime due to secondary zoomable scale" & vbCr & vbLf & _
            "        x.zoomable().domain(d3.event.transform.rescaleX(zoomableInit).domain());" & vbCr & vbLf & _
            "        draw();" & vbCr & vbLf & _
            "    }" & vbCr & vbLf & vbCr & vbLf & _
            "    function draw() {" & vbCr & vbLf & _
            "        " & candlestickcode & vbCr & vbLf & _
            "        svg.select('g.volume.axis').call(volumeAxis);" & vbCr & vbLf & _
            "        svg.select('g.x.axis').call(xAxis);" & vbCr & vbLf & _
            "        svg.select('g.y.axis').call(yAxis);        " & vbCr & vbLf & _
            "        xtscale.call(xTopAxis);        " & vbCr & vbLf & _
            "        yrscale.call(yRightAxis);" & vbCr & vbLf & _
            "        svg.select('g.volume').call(volume);" & vbCr & vbLf & _
            "        lastdate.call(timeTopAnnotation);" & vbCr & vbLf & _
            "        lastclose.call(ohlcRightAnnotation);" & vbCr & vbLf & _
            "        svg.selectAll('g.tradearrow').datum(tradedata).call(tradearrow); " & vbCr & vbLf & _
            "    }" & vbCr & vbLf & vbCr & vbLf & _
            "    function spin(selection, duration) {" & vbCr & vbLf & _
            "        selection.transition()" & vbCr & vbLf & _
            "            .ease(d3.easeLinear)" & vbCr & vbLf & _
            "            .duration(duration)" & vbCr & vbLf & _
            "            .attrTween('transform', function() {" & vbCr & vbLf & _
            "                return d3.interpolateString('rotate(0)', 'rotate(360)');" & vbCr & vbLf & _
            "            });" & vbCr & vbLf & vbCr & vbLf & _
            "        setTimeout(function() { spin(selection, duration); }, duration);" & vbCr & vbLf & _
            "    }" & vbCr & vbLf & vbCr & vbLf & _
            "    function loader(spincall) {" & vbCr & vbLf & _
            "        if (spinner == 1 && spincall == 1) {" & vbCr & vbLf & _
            "        canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}}" & vbCr & vbLf & _
            "    return {" & vbCr & vbLf & _
            "      loader: loader" & vbCr & vbLf & _
            "    };" & vbCr & vbLf & _
            "   }    " & vbCr & vbLf & vbCr & vbLf & _
            "    var newSym = " & splitchart1.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & symbolsuffix & ";" & vbCr & vbLf & _
            "    var foo = splitchart('" & JsText(splitchart1.currentsymbol.Replace("^", "").Split(".")(0)) & "', '" & JsText(splitchart1.currentname) & "', " & splitchart1.currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") & ", " & width \ 2 & ", " & height \ 2 & ", '" & splitchart1.totalrecords & "', 1, '" & splitchart1.finalclose & "', newSym" & "); " & vbCr & vbLf & _
            "    function loading(){foo.loader(1);}" & vbCr & vbLf &
            "    " & chart2call & "    " & vbCr & vbLf & _
            "    " & chart3call & "   " & vbCr & vbLf & _
            "    " & chart4call & "             " & vbCr & vbLf & _
            "    " & "</script><div id='tabmenu'>" & Form13.tabcode & "</div></body></html>"

            ' Inside splitchart, the rows shown start at splitStart = Math.round(totalRecords ×
            ' Form13.splitstart / 100). For example, 500 records and splitstart 40 give 200, so
            ' rows 200 to 499 are parsed, sorted by date and plotted. The top date annotation
            ' reads x.domain() at max id minus min id. With ids 200 to 499 this is index 299, the
            ' last of the 300 dates. Only chart 1's handle is kept in foo, so the page-level
            ' loading() shows a spinner for chart 1 alone.
            Return zoomcode

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the portfolio status page. Form13.statusdata is pasted inside draw() and must declare
    ''' three things:
    ''' </summary>
    Public Function statuschart(ByVal width As String, ByVal height As String, Optional ByVal message As Integer = 0, Optional ByVal resize As Integer = 0)
        ' Inside draw(p, q), the pasted statusdata is used as follows. axes.xscale.min and max,
        ' and axes.yscale.min and max, set the domains, and chart.header.title gives the title.
        ' Objects named line0, line1 and so on each supply start.color, start.x, start.y,
        ' start.name, finish.x and finish.y, read through eval by index. Because the text sits
        ' inside draw(), it runs again on every redraw.
        Try
            ' candlestickcode here only names the style passed to mystyle; nothing on this page is
            ' a candlestick. The control form's left margin is width / 2 - 230, computed in VB,
            ' where / on the width text gives a Double. Width "900" gives 220px.
            Dim candlestickcode = "zoomcode"
            ' Form13.allLines is pasted as the second argument of .property('checked', …), and
            ' Form13.selchart as the value of j. Both must be valid JavaScript literals, and j
            ' should be 0 to 3 for a radio button to start checked.
            Dim gentext = "#000"
            ' gentext colours the radio and checkbox labels; chartcolor 1 switches them to white.
            If Form13.chartcolor = 1 Then
                ' The page reaches the host only through window.external. A radio change calls
                ' tabControl(3, 0, value), with value the index 0 to 3 of Portfolio, Watchlist,
                ' Tradebook or Buylist. Prev and Next untick Select all and call prevStatus or
                ' nextStatus. Ticking Select all calls selectAll(1) and redraws every record.
                ' Unticking calls selectAll(0) and then the Next handler.
                gentext = "#fff"
            End If

            ' The .attrs calls come from d3-selection-multi, which is fetched from d3js.org rather
            ' than bundled. The radio buttons and the Select all checkbox therefore depend on that
            ' script loading.
            Dim zoomcode As String = styles.header & styles.mystyle(candlestickcode) & "<body><br>" & scripts.import & "<script src='https://d3js.org/d3-selection-multi.v1.min.js'></script>" & "<script>" & vbNewLine & _
            "
            var margin = {top: 20, right: 30, bottom: 30, left: 30},
                width = " & width & " - margin.left - margin.right,
                height = " & height & " - margin.top - margin.bottom - 25;

    var x = d3.scaleLinear().range([0, width]);

    var y = d3.scaleLinear().range([height, 0]);  

    var xAxis, xTopAxis;
    xAxis = d3.axisBottom(x);
    xTopAxis = d3.axisTop(x);

    var yAxis = d3.axisLeft(y);
    
    var yRightAxis = d3.axisRight(y);    

    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');
    
    var radius = Math.min(width, height) / 15;
    var tau = 3 * Math.PI;      
    var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0);
    var spinleft = width/2 + margin.left;
    var spintop = height/2 + margin.top + 5;

    var canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + spinleft + ',' + spintop + ')'); 

    svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height + ')');

    svg.append('clipPath').attr('id', 'clip').append('rect').attr('x', 0).attr('y', y(1)).attr('width', width).attr('height', y(0) - y(1));

    svg.append('g').attr('class', 'y axis');              

    var spincall = " & Form13.loader & "
    if (spincall == 1) {
    canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}
    var message = " & message & "
    if (message == 1){
    svg.append('text').style('font-size','12px').attr('x', width/2).attr('y', height/2).text('No stocks listed');}

    svg.append('text').style('font-size','12px').attr('x', (width/2)-50).attr('y', height+ margin.top+10).text('Number of traded days');

    var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);

    var yrscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(yRightAxis);   

    var nextClick = 0
    var shapeData = ['Portfolio', 'Watchlist', 'Tradebook', 'Buylist'], 
     j = " & Form13.selchart & ";  // Choose portfolio as default
      	// Create the shape selectors
	var form = d3.select('body').append('form').attr('style', 'margin-left:" & width / 2 - 230 & "px;margin-top:10px');
	
	var buttons1 = form.append('button')
	    .text('Prev')
	    .attr('id', 'button1')
        .attr('type', 'button')
	    .classed('button', true)
	    .attr('style','margin-right:15px')
	    .on('click', function(){
	        previousDataset();
	    });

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
	
	 labelEnter.append('label').style('font-size','12px').style('margin-right','15px').style('color','" & gentext & "').text(function(d) {return d;}); 
   
     d3.selectAll('input').on('change', selectDataset);
     
	 var button2 = form.append('button')
	    .text('Next')
	    .attr('id', 'button2')
        .attr('type', 'button')
	    .classed('button', true)
	    .on('click', function(){
	        nextDataset();
	    }); 

    var checkall = form.append('checkbox')
	    .insert('input')
        .attr('id', 'checkall')
	    .attrs({
	        type: 'checkbox',
	        class: 'shape',
	        name: 'mode',
	        style: 'margin-left:15px'
	    })
        .property('checked'," & Form13.allLines & ")
	    .on('change', function(){
	        var selected = this.value;
        	this.checked ? allLines(1) : allLines(0);
	    }); 

    var checklabel = form.select('checkbox')
        .append('label')
        .style('font-size','12px')
        .style('margin-left','5px')
        .style('color','" & gentext & "')
        .text('Select all');


    var nlines;
    nlines = " & Form13.setsize & ";
    if (nlines > " & Form13.numrecords & "){ nlines = " & Form13.numrecords & ";}
    draw(0,nlines);

   function selectDataset() {
    	var value = this.value;
    	window.external.tabControl(3,0,value);
	} 
    
    function nextDataset() {
        d3.selectAll('#checkall').property('checked', false);
        window.external.nextStatus();
    }   
    
    function previousDataset() {
        d3.selectAll('#checkall').property('checked', false);
        window.external.prevStatus();
    } 
         
	function allLines(x) {
	    if (x == 1){
            window.external.selectAll(1);
	        draw(0," & Form13.numrecords & ");}
	    else {
            window.external.selectAll(0);
            nextDataset();
        }
	}

    function draw(p,q) {

" & Form13.statusdata & "

    if (axes.xscale.max < 10) {
    xAxis = d3.axisBottom(x).tickFormat(d3.format(',.0d')).ticks(axes.xscale.max);
    xTopAxis = d3.axisTop(x).tickFormat(d3.format(',.0d')).ticks(axes.xscale.max);}

    x.domain([axes.xscale.min, axes.xscale.max]);
    y.domain([axes.yscale.min, axes.yscale.max]);

    if(d3.select('#checkall').property('checked')){
        p = 0;
        q = " & Form13.numrecords & ";}
    if (q > " & Form13.numrecords & "){q = " & Form13.numrecords & ";}

    svg.selectAll('line').remove();
    svg.selectAll('path').remove();
    svg.selectAll('#stck').remove();
    svg.selectAll('#title').remove();
    svg.append('text').attr('id', 'title').style('font-size','12px').attr('x', 5).attr('y', 15).text(chart.header.title);
    var xpad = 0.2;
    if (width < 770) {xpad = -40;}
    var i = p;
	 while (i < q){   
     svg.append('line')
    .style('stroke', eval('line' + i + '.start.color'))
    .attr('stroke-width', 2)
    .attr('x1', x(eval('line' + i + '.start.x')))
    .attr('y1', y(eval('line' + i + '.start.y')))
    .attr('x2', x(eval('line' + i + '.finish.x')))
    .attr('y2', y(eval('line' + i + '.finish.y')));   
    svg.append('text').style('font-size','12px').attr('id', 'stck').attr('x', x(eval('line' + i + '.finish.x'))+xpad).attr('y', function(d) {return eval('line' + i + '.finish.y') > 0 ? y(eval('line' + i + '.finish.y'))+3 : y(eval('line' + i + '.finish.y'));}).text(eval('line' + i + '.start.name') + ', ' + eval('line' + i + '.finish.y') + '%').attr('clip-path', 'url(#clip)');
      i++;
    }
        svg.select('g.x.axis').call(xAxis);
        svg.select('g.y.axis').call(yAxis);        
        xtscale.call(xTopAxis);        
        yrscale.call(yRightAxis);
     return;
    }

    function spin(selection, duration) {
        selection.transition()
            .ease(d3.easeLinear)
            .duration(duration)
            .attrTween('transform', function() {
                return d3.interpolateString('rotate(0)', 'rotate(360)');
            });

        setTimeout(function() { spin(selection, duration); }, duration);
    }

  function pageLoading() {
   canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}
           
    " & "</script><div style='padding-top:13px'>" & Form13.tabcode & "</div></body></html>"

            ' The first draw covers records 0 up to the smaller of setsize and numrecords. For
            ' example, setsize 10 with 6 records draws line0 to line5, and a ticked Select all
            ' widens any draw to every record. Each draw first removes all lines, paths, labels
            ' and the title, then appends a line and a label per record. When xscale.max is below
            ' 10, the x axes show whole-number ticks, one per unit up to max. Labels move 40px
            ' left of the line end when width is under 770, and 3px down when the end value is
            ' positive.
            Return zoomcode

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the comparison page for up to five series. The normalchart strings must declare data1
    ''' to data5 before this script runs. data1 must hold at least one row, because its first and
    ''' last dates are read. A type of "Daily" picks the day-only date format; any other value is
    ''' treated as intraday. Exceptions are swallowed and Nothing is returned.
    ''' </summary>
    Public Function NormalizedChart(ByVal width As String, ByVal height As String, ByVal type As String, Optional ByVal loader As Integer = 0, Optional ByVal message As Integer = 0)
        ' mycode only selects the candlecode style; the comparison script is written inline.
        ' GetNormalString(loader) comes first, then data1 to data5 each on its own line, so those
        ' five arrays exist before the script reads them.
        Dim mycode = "candlecode"
        ' Every date is parsed and turned into milliseconds with unary +, and price is copied into
        ' close. When type is exactly 'Intraday' and data1 spans more than 50000 seconds, x
        ' becomes a financetime scale over the dates of the longest series. A 09:30 start and a
        ' 16:00 end the next day span 109800 seconds, so that case switches. Otherwise x is a time
        ' scale over the longest series' date extent. A type that is neither 'Daily' nor
        ' 'Intraday' parses intraday dates but keeps the time scale.
        Try
            ' The axes use a +.2% format, so price is expected as a fractional change. For
            ' example, 0.0123 shows as +1.23%.
            Dim candlestickcode As String = styles.header & styles.mystyle(mycode) & "<body><br><br>" & scripts.import & vbNewLine & "<script>" & vbNewLine & normalchart.GetNormalString(loader) & vbNewLine & normalchart.data1 & vbNewLine & normalchart.data2 & vbNewLine & normalchart.data3 & vbNewLine & normalchart.data4 & vbNewLine & normalchart.data5 & vbNewLine & _
              "
  var margin = {
      top: 30,
      right: 30,
      bottom: 40,
      left: 50
    },
    width = " & width & " - margin.left - margin.right,
    height = " & height & " - margin.top - margin.bottom;  

  // Set the ranges
  var x = d3.scaleTime().range([0, width]);
  //var x = techan.scale.financetime().range([0, width]).outerPadding(0);
  var y = d3.scaleLinear().range([height, 0]);

  var xAxis = d3.axisBottom(x).ticks(6);
  var xTopAxis = d3.axisTop(x).ticks(4);
  var yAxis = d3.axisLeft(y).tickFormat(d3.format('+.2%'));
  var yRightAxis = d3.axisRight(y).tickFormat(d3.format('+.2%'));

  var type = '" & type & "';
  var parseDate;
  var timeTopAnnotation;
  if (type == 'Daily'){
  parseDate = d3.timeParse('%d %b %Y');
  timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('%d %b %Y')).width(85);}
  else {
  parseDate = d3.timeParse('%d-%b-%Y %I:%M.%S %p');
  timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('%d-%b %I:%M.%S %p')).width(110);}

  // Adds the svg canvas
  var svg = d3.select('body')
    .append('svg')
    .attr('width', width + margin.left + margin.right)
    .attr('height', height + margin.top + margin.bottom)
    .append('g')
    .attr('transform',
      'translate(' + margin.left + ',' + margin.top + ')');

  var radius = Math.min(width, height) / 15;
  var tau = 3 * Math.PI;      
  var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0);

  var canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')'); 
  svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height + ')');
  svg.append('g').attr('class', 'y axis');
  var lastdate = svg.append('g').attr('class', 'x annotation top');
  var firstdate = svg.append('g').attr('class', 'x annotation top');
  if (" & message & " == 1){
   svg.append('text').style('font-size','16px').style('opacity', '0.5').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle').attr('x',width * 0.5).attr('y','50%').transition().duration(15000).text('To add charts, type in the textbox to the right.').style('font-size','16px').transition().duration(4500).text('');
   svg.append('text').style('font-size','16px').style('opacity', '0.5').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle').attr('x',width * 0.5).attr('y','53%').transition().duration(15000).text('Use the arrows above to zoom & pan the chart.').style('font-size','16px').transition().duration(4500).text('');  }


  // Define the line
   var priceline1 = d3.line().x(function(d) { return x(d.date);}).y(function(d) {return y(d.close);});    
   var priceline2 = d3.line().x(function(d) { return x(d.date);}).y(function(d) {return y(d.close);});
   var priceline3 = d3.line().x(function(d) { return x(d.date);}).y(function(d) {return y(d.close);}); 
   var priceline4 = d3.line().x(function(d) { return x(d.date);}).y(function(d) {return y(d.close);});  
   var priceline5 = d3.line().x(function(d) { return x(d.date);}).y(function(d) {return y(d.close);});       
   
   // Get the data
  var p = 0;
  data1.forEach(function(d) {p=p+1; d.date = +parseDate(d.date);d.close = +d.price;});  
  data2.forEach(function(d) { d.date = +parseDate(d.date);d.close = +d.price;});  
  data3.forEach(function(d) { d.date = +parseDate(d.date);d.close = +d.price;});
  data4.forEach(function(d) { d.date = +parseDate(d.date);d.close = +d.price;});
  data5.forEach(function(d) { d.date = +parseDate(d.date);d.close = +d.price;});  

  var sameday = 1;
  if (parseInt(data1[data1.length-1].date - data1[0].date)/1000 > 50000 && type == 'Intraday'){
  sameday = 0;
  x = techan.scale.financetime().range([0, width]).outerPadding(0);
  xAxis = d3.axisBottom(x).ticks(6);
  xTopAxis = d3.axisTop(x).ticks(4);
  timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('%d-%b %I:%M.%S %p')).width(110);}

  var close = techan.plot.close().xScale(x).yScale(y);
  var withData = [data1.length,data2.length,data3.length,data4.length,data5.length];
  var largest = 1;
  var ndata = 0;
  for (var i = 0; i < withData.length; ++i)
  {
  	   if (withData[i] > 1){ndata = ndata + 1;}
       if (withData[i] >= largest)
       {
       	   largest = withData[i];          
           var s = i+1;
           if(sameday == 0){ x.domain(eval('data' + s + '.map(close.accessor().d)'));} 
           else {x.domain(eval('d3.extent(data' + s + ', function(d) {return d.date;})'));}

       }
  }
  y.domain([Math.min(d3.min(data1, function(d) {return d.close;}),d3.min(data2, function(d) {return d.close;}),d3.min(data3, function(d) {return d.close;}),d3.min(data4, function(d) {return d.close;}),d3.min(data5, function(d) {return d.close;})), Math.max(d3.max(data1, function(d) {return d.close;}),d3.max(data2, function(d) {return d.close;}),d3.max(data3, function(d) {return d.close;}),d3.max(data4, function(d) {return d.close;}),d3.max(data5, function(d) {return d.close;}))]);
  
  svg.append('path').attr('class', 'compareline1').attr('d', priceline1(data1));
  svg.append('path').attr('class', 'compareline2').attr('d', priceline2(data2));
  svg.append('path').attr('class', 'compareline3').attr('d', priceline3(data3));
  svg.append('path').attr('class', 'compareline4').attr('d', priceline4(data4));
  svg.append('path').attr('class', 'compareline5').attr('d', priceline5(data5));  
  
  // Add the Legend
  legendSpace = parseInt(width / ndata); 
  svg.append('text').data(data1).attr('x', parseInt((legendSpace / 2) + 0 * legendSpace)).attr('y', height + (margin.bottom / 2) + 20).attr('class', 'compareline1').text(function(d) {return d.symbol;});
  svg.append('text').data(data2).attr('x', parseInt((legendSpace / 2) + 1 * legendSpace)).attr('y', height + (margin.bottom / 2) + 20).attr('class', 'compareline2').text(function(d) {return d.symbol;});
  svg.append('text').data(data3).attr('x', parseInt((legendSpace / 2) + 2 * legendSpace)).attr('y', height + (margin.bottom / 2) + 20).attr('class', 'compareline3').text(function(d) {return d.symbol;});
  svg.append('text').data(data4).attr('x', parseInt((legendSpace / 2) + 3 * legendSpace)).attr('y', height + (margin.bottom / 2) + 20).attr('class', 'compareline4').text(function(d) {return d.symbol;});
  svg.append('text').data(data5).attr('x', parseInt((legendSpace / 2) + 4 * legendSpace)).attr('y', height + (margin.bottom / 2) + 20).attr('class', 'compareline5').text(function(d) {return d.symbol;});

    var clearText =  svg.append('text')
      .attr('x', width - 5) // space legend
      .attr('y', height + (margin.bottom / 2) + 20)
      .attr('class', 'legend') // style the legend
      .text('Clear');
      
    clearText.on('mouseover',function(d){
                d3.select(this)
                    .style('cursor', 'pointer');
            })
            .on('mouseout',function(d){
                d3.select(this)
                    .style('cursor', '');
            })
            .on('click',clearlist);

  var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);

  var yrscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(yRightAxis);

  svg.select('g.x.axis').call(xAxis);
  svg.select('g.y.axis').call(yAxis);
  xtscale.call(xTopAxis);
  yrscale.call(yRightAxis);
  firstdate.datum([{value: x.domain()[0]}]).call(timeTopAnnotation);
  if(sameday == 1){lastdate.datum([{value: x.domain()[1]}]).call(timeTopAnnotation);}
  else {lastdate.datum([{value: x.domain()[largest-1]}]).call(timeTopAnnotation);}

  function spin(selection, duration) {
        selection.transition()
            .ease(d3.easeLinear)
            .duration(duration)
            .attrTween('transform', function() {
                return d3.interpolateString('rotate(0)', 'rotate(360)');
            });

        setTimeout(function() { spin(selection, duration); }, duration);
  }

  function clearlist() {
  window.external.clearnormallist();}

  function loading() {
  canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}

" & "</script><div style='padding-top:13px'>" & Form13.tabcode & "</div></body></html>"

            ' The loop takes the longest series for the x domain, with ties going to the later
            ' one, and counts in ndata the series with more than one row. Each legend label k sits
            ' at legendSpace/2 + k × legendSpace, where legendSpace = width / ndata. Clear calls
            ' window.external.clearnormallist(), and loading() draws the centred spinner for the
            ' host. With message 1, the two hints appear at once and are blanked by the chained
            ' transition after about 15 seconds.
            Return candlestickcode
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the guided tour page. The tour images are read by absolute path from
    ''' Utilities\images\slide under the application's startup folder. A width above 1000 wraps the
    ''' layout in the centred 925px container class. Otherwise the class is empty and the layout
    ''' stays at the top left. Exceptions are swallowed and Nothing is returned.
    ''' </summary>
    Public Function democode(ByVal width As String, ByVal height As String)
        ' width arrives as text but is compared with a number and has 40 subtracted from it, which
        ' relies on VB's late conversion. Width text that is not numeric throws there, the empty
        ' Catch swallows it, and Nothing is returned.
        Try
            ' When the width test fails, ccode stays empty and the wrapper div gets class='', so
            ' the .container rule defined in the page does not apply.
            Dim ccode As String = ""
            Dim pathstring As String
            ' For example, "1024" gives the centred 925px container, while "1000" does not,
            ' because the test is strictly greater than 1000.
            If width > 1000 Then
                ccode = "container"
            End If

            ' StartupPath has no trailing separator, so every image src below is this folder
            ' followed by "\Utilities\images\slide\imgN.png". The folder text goes into the
            ' attributes as it is.
            pathstring = System.Windows.Forms.Application.StartupPath

            ' Each intro step names a div id, so renaming or removing an imgN div also needs its
            ' step changed. img0 is a 1×1 anchor for the opening step. Steps run in the listed
            ' order, not by id number.
            Dim demotext = "<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.0 Transitional//EN' 'http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd'>" & vbCr & vbLf &
            "<html xmlns='http://www.w3.org/1999/xhtml'>" & vbCr & vbLf & vbCr & vbLf &
            "<head>" & vbCr & vbLf &
            "<meta content='text/html; charset=utf-8' http-equiv='Content-Type' />" & vbCr & vbLf &
            "<title>LorveRio Demo</title>" & vbCr & vbLf & vbCr & vbLf &
            "    <!-- styles -->" & vbCr & vbLf &
            "    <style>" & My.Resources.bootstrap_min & "</style>" & vbCr & vbLf &
            "    <style>" & My.Resources.demo & "</style>" & vbCr & vbLf & vbCr & vbLf &
            "    <!-- Add IntroJs styles -->" & vbCr & vbLf &
            "    <style>" & My.Resources.introjs & "</style>" & vbCr & vbLf &
            "    <style>" & My.Resources.bootstrap_responsive_min & "</style>" & vbCr & vbLf &
            "    " & vbCr & vbLf &
            "<style>" & vbCr & vbLf &
            ".container" & vbCr & vbLf &
            "{" & vbCr & vbLf &
            vbTab & "width: 925px;" & vbCr & vbLf &
            vbTab & vbCr & vbLf &
            vbTab & "position: absolute;" & vbCr & vbLf &
            vbTab & "top:0;" & vbCr & vbLf &
            vbTab & "bottom: 0;" & vbCr & vbLf &
            vbTab & "left: 0;" & vbCr & vbLf &
            vbTab & "right: 0;" & vbCr & vbLf &
            "  " & vbTab & vbCr & vbLf &
            vbTab & "margin: auto;" & vbCr & vbLf &
            "}" & vbCr & vbLf & vbCr & vbLf &
            "</style>" & styles.tabstyle & vbCr & vbLf & vbCr & vbLf &
            "<script type='text/javascript'>" & vbCr & vbLf &
            "     function reload () {" & vbCr & vbLf &
            "       window.external.showdemo();" & vbCr & vbLf &
            "     }" & vbCr & vbLf &
            "</script>" & vbCr & vbLf & vbCr & vbLf &
            "</head>" & vbCr & vbLf & vbCr & vbLf &
            "<body onload='startIntro();'>" & scripts.import & vbCr & vbLf & vbCr & vbLf &
            "<div class='" & ccode & "'>" & vbCr & vbLf &
            "<div id='img0' style='position: absolute; width: 1px; height: 1px; z-index: 1; left: 372px; top: 218px'></div>" & vbCr & vbLf &
            "<div id='img1' style='position: absolute; width: 916px; height: 30px; z-index: 1; left: 20px; top: 17px'>" & vbCr & vbLf &
            vbTab & "<img  alt='header' src='" & pathstring & "\Utilities\images\slide\img1.png' width='916' height='30' /></div>" & vbCr & vbLf &
            "<div id='img2' style='position: absolute; width: 107px; height: 84px; z-index: 1; left: 20px; top: 47px'>" & vbCr & vbLf &
            vbTab & "<img alt='databox'  src='" & pathstring & "\Utilities\images\slide\img2.png' width='107' height='84' /></div>" & vbCr & vbLf &
            "<div id='img3' style='position: absolute; width: 109px; height: 24px; z-index: 1; left: 20px; top: 130px'>" & vbCr & vbLf &
            vbTab & "<img alt='exchange'  src='" & pathstring & "\Utilities\images\slide\img3.png' width='109' height='24' /></div>" & vbCr & vbLf &
            "<div id='img4' style='position: absolute; width: 109px; height: 220px; z-index: 1; left: 20px; top: 154px'>" & vbCr & vbLf &
            vbTab & "<img alt='stocklist'  src='" & pathstring & "\Utilities\images\slide\img4.png' width='109' height='220' /></div>" & vbCr & vbLf &
            "<div id='img5' style='position: absolute; width: 107px; height: 126px; z-index: 1; left: 20px; top: 374px'>" & vbCr & vbLf &
            vbTab & "<img alt='buylist'  src='" & pathstring & "\Utilities\images\slide\img5.png' width='107' height='126' /></div>" & vbCr & vbLf &
            "<div id='img6' style='position: absolute; width: 106px; height: 102px; z-index: 1; left: 20px; top: 500px'>" & vbCr & vbLf &
            vbTab & "<img alt='selllist'  src='" & pathstring & "\Utilities\images\slide\img6.png' width='106' height='102' /></div>" & vbTab & vbCr & vbLf &
            "<div id='img7' style='position: absolute; width: 163px; height: 25px; z-index: 1; left: 127px; top: 47px; '>" & vbCr & vbLf &
            vbTab & "<img alt='toolbar'  src='" & pathstring & "\Utilities\images\slide\img7.png' width='163' height='25' /></div>" & vbTab & vbCr & vbLf &
            "<div id='img8' style='position: absolute; width: 47px; height: 25px; z-index: 1; left: 288px; top: 47px'>" & vbCr & vbLf &
            vbTab & "<img alt='stockfilter'  src='" & pathstring & "\Utilities\images\slide\img8.png' width='47' height='25' /></div>" & vbCr & vbLf &
            "<div id='img9' style='position: absolute; width: 197px; height: 25px; z-index: 1; left: 335px; top: 47px'>" & vbCr & vbLf &
            vbTab & "<img alt='search'  src='" & pathstring & "\Utilities\images\slide\img9.png' width='197' height='25' /></div>" & vbCr & vbLf &
            "<div id='img10' style='position: absolute; width: 158px; height: 25px; z-index: 1; left: 532px; top: 47px'>" & vbCr & vbLf &
            vbTab & "<img alt='exchange'  src='" & pathstring & "\Utilities\images\slide\img10.png' width='158' height='25' /></div>" & vbCr & vbLf &
            "<div id='img11' style='position: absolute; width: 134px; height: 24px; z-index: 1; left: 691px; top: 47px'>" & vbCr & vbLf &
            vbTab & "<img alt='toolbar'  src='" & pathstring & "\Utilities\images\slide\img11.png' width='134' height='24' /></div>" & vbCr & vbLf &
            "<div id='img12' style='position: absolute; width: 110px; height: 178px; z-index: 1; left: 826px; top: 47px'>" & vbCr & vbLf &
            vbTab & "<img alt='watchlist'  src='" & pathstring & "\Utilities\images\slide\img12.png' width='110' height='178' /></div>" & vbCr & vbLf &
            "<div id='img13' style='position: absolute; width: 568px; height: 251px; z-index: 1; left: 127px; top: 73px'>" & vbCr & vbLf &
            vbTab & "<img alt='chart'  src='" & pathstring & "\Utilities\images\slide\img13.png' width='568' height='251' /></div>" & vbCr & vbLf &
            "<div id='img25' style='position: absolute; width: 570px; height: 103px; z-index: 1; left: 126px; top: 324px'>" & vbCr & vbLf &
            vbTab & "<img alt='syvanix oscillator indicator'  src='" & pathstring & "\Utilities\images\slide\img25.png' width='570' height='103' /></div>" & vbCr & vbLf &
            "<div id='img14' style='position: absolute; width: 569px; height: 94px; z-index: 1; left: 128px; top: 428px'>" & vbCr & vbLf &
            vbTab & "<img alt='syvanix oscillator indicator'  src='" & pathstring & "\Utilities\images\slide\img14.png' width='569' height='94' /></div>" & vbCr & vbLf &
            "<div id='img15' style='position: absolute; width: 569px; height: 52px; z-index: 1; left: 127px; top: 523px'>" & vbCr & vbLf &
            vbTab & "<img alt='time scale'  src='" & pathstring & "\Utilities\images\slide\img15.png' width='569' height='52' /></div>" & vbCr & vbLf &
            "<div id='img26' style='position: absolute; width: 567px; height: 30px; z-index: 1; left: 127px; top: 574px'>" & vbCr & vbLf &
            vbTab & "<img alt='time scale'  src='" & pathstring & "\Utilities\images\slide\img26.png' width='567' height='30' /></div>" & vbCr & vbLf &
            "<div id='img16' style='position: absolute; width: 136px; height: 94px; z-index: 1; left: 695px; top: 74px'>" & vbCr & vbLf &
            vbTab & "<img alt='toolbar'  src='" & pathstring & "\Utilities\images\slide\img16.png' width='136' height='94' /></div>" & vbCr & vbLf &
            "<div id='img17' style='position: absolute; width: 136px; height: 98px; z-index: 1; left: 695px; top: 163px'>" & vbCr & vbLf &
            vbTab & "<img alt='stock simulation'  src='" & pathstring & "\Utilities\images\slide\img17.png' width='136' height='98' /></div>" & vbCr & vbLf &
            "<div id='img24' style='position: absolute; width: 135px; height: 44px; z-index: 1; left: 695px; top: 260px'>" & vbCr & vbLf &
            vbTab & "<img alt='stock simulation'  src='" & pathstring & "\Utilities\images\slide\img24.png' width='135' height='44' /></div>" & vbCr & vbLf &
            "<div id='img18' style='position: absolute; width: 133px; height: 125px; z-index: 1; left: 695px; top: 303px'>" & vbCr & vbLf &
            vbTab & "<img alt='time period'  src='" & pathstring & "\Utilities\images\slide\img18.png' width='133' height='125' /></div>" & vbCr & vbLf &
            "<div id='img19' style='position: absolute; width: 133px; height: 174px; z-index: 1; left: 695px; top: 426px'>" & vbCr & vbLf &
            vbTab & "<img alt='technical indicators'  src='" & pathstring & "\Utilities\images\slide\img19.png' width='133' height='174' /></div>" & vbCr & vbLf &
            "<div id='img20' style='position: absolute; width: 110px; height: 179px; z-index: 1; left: 826px; top: 225px'>" & vbCr & vbLf &
            vbTab & "<img alt='portfolio'  src='" & pathstring & "\Utilities\images\slide\img20.png' width='110' height='179' /></div>" & vbCr & vbLf &
            "<div id='img21' style='position: absolute; width: 110px; height: 201px; z-index: 1; left: 826px; top: 404px'>" & vbCr & vbLf &
            vbTab & "<img alt='tradebook'  src='" & pathstring & "\Utilities\images\slide\img21.png' width='110' height='201' /></div>" & vbCr & vbLf &
            "<div id='img22' style='position: absolute; width: 916px; height: 25px; z-index: 1; left: 20px; top: 600px'>" & vbCr & vbLf &
            vbTab & "<img alt='footbar'  src='" & pathstring & "\Utilities\images\slide\img22.png' width='916' height='25' /></div>" & vbCr & vbLf &
            "<div id='img23' style='position: absolute; width: 67px; height: 77px; z-index: 1; left: 508px; top: 145px'>" & vbTab & vbCr & vbLf &
            vbTab & "<img alt='support resistance'  src='" & pathstring & "\Utilities\images\slide\img23.png' width='67' height='77' /></div>" & vbCr & vbLf & vbCr & vbLf &
            "</div>" & vbTab & vbCr & vbLf &
            "    <script>" & My.Resources.intro & "</script>" & vbCr & vbLf &
            "    <script type='text/javascript'>" & vbCr & vbLf &
            "      function startIntro(){" & vbCr & vbLf &
            "        var intro = introJs();" & vbCr & vbLf &
            "          intro.setOptions({" & vbCr & vbLf &
            "            steps: [" & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img0'," & vbCr & vbLf &
            "                intro: 'This is a short step by step tutorial about the main features of LorveRio. Please click <span style=\'color: green;\'><b>next</b></span> to continue.'" & vbCr & vbLf &
            "              },            " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img2'," & vbCr & vbLf &
            "                intro: 'You can either use Yahoo data which is available as default, or <b>import local data</b> stored in your PC in metastock or csv format. You just need to show the folder location of your End-of-Day or intraday data.'," & vbCr & vbLf &
            "                position: 'right'" & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img3'," & vbCr & vbLf &
            "                intro: 'For Yahoo data, you can select the <b>stock exchange</b> from this menu. Yahoo supports 28 exchanges from around the world. You could use this <span style=\'color: green;\'><b>free data</b></span> for backtesting your trading strategies.'," & vbCr & vbLf &
            "                position: 'right'" & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img4'," & vbCr & vbLf &
            "                intro: 'All the stocks available in your database or stock exchange will be listed in this <span style=\'color: green;\'><b>stocklist</b></span>. You can select a symbol and its chart will display. You can modify this list using the icons above.'," & vbCr & vbLf &
            "                position: 'right'" & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img9'," & vbCr & vbLf &
            "                intro: 'Type the name of a stock and it will give you suggestions as you type. If you do not find the stock you are searching, type the first few characters and <span style=\'color: blue;\'><b>click enter</b></span> on your keyboard.'," & vbCr & vbLf &
            "                position: 'bottom'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img13'," & vbCr & vbLf &
            "                intro: 'Price and volume charts are available in candlestick, OHLC, <span style=\'color: green;\'><b>Heikin</b></span>-<span style=\'color: red;\'><b>Ashi</b></span> and line formats. A <b>percentage scale</b> allows you to read % change over a period right from the chart using cross-hair tools.'," & vbCr & vbLf &
            "                position: 'bottom'                " & vbCr & vbLf &
            "              },              " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img23'," & vbCr & vbLf &
            "                intro: '<span style=\'color: brown;\'><b>Sell</b></span> and <span style=\'color: blue;\'><b>Buy</b></span> markers like these, or resistance and support levels will be displayed on the chart and its values can be read from chart legend as you place mouse over them.'," & vbCr & vbLf &
            "                position: 'bottom'                " & vbCr & vbLf &
            "              }, " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img16'," & vbCr & vbLf &
            "                intro: 'Use these buttons to run scanner, display trade signals, backtesting, different types of charts and tools.'," & vbCr & vbLf &
            "                position: 'bottom'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img15'," & vbCr & vbLf &
            "                intro: 'This time scale displays the closing price for the entire available data. The <b>greyed area</b> is the currently selected period. You can move that or stretch or shrink that area to change the displayed time scale.'," & vbCr & vbLf &
            "                position: 'top'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img11'," & vbCr & vbLf &
            "                intro: 'These buttons can also be used to change the displayed <b>time scale</b>. Moving the scroll buttton of your mouse will also do the same. The <span style=\'color: blue;\'><b>color</b></span> of the chart can be changed and a zoom and manual refresh button is provided.'," & vbCr & vbLf &
            "                position: 'bottom'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img18'," & vbCr & vbLf &
            "                intro: 'Changing to different <b>time period</b> of EOD and intraday can be done here. Intraday similarly has different time scales in minutes and hours.'," & vbCr & vbLf &
            "                position: 'left'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img14'," & vbCr & vbLf &
            "                intro: '<span style=\'color: blue;\'><b>Syvanix Oscillator</b></span> is a unique indicator of LorveRio. It is a trend indicator and is strong above the <span style=\'color: red;\'><b>zeroline</b></span>. Based on it, signals are generated for scalping, day trading, short term and long term trading..'," & vbCr & vbLf &
            "                position: 'right'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img25'," & vbCr & vbLf &
            "                intro: '<span style=\'color: blue;\'><b>Syvanix Momentum Oscillator</b></span> is a momentum indicator. Based on it, signals are generated for swing trading and momentum trading.'," & vbCr & vbLf &
            "                position: 'right'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img24'," & vbCr & vbLf &
            "                intro: 'Select the <span style=\'color: green;\'><b>trade signal</b></span> from this dropdown menu. Scalping, Day trading, Swing trading, Momentum trading, Short term and Long term trading signals are available.'," & vbCr & vbLf &
            "                position: 'left'                " & vbCr & vbLf &
            "              }, " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img8'," & vbCr & vbLf &
            "                intro: 'A <span style=\'color: blue;\'><b>stock filter</b></span> is available that will scan for all types of trade signals to create a <b>buy list</b> and <b>sell list</b> <i>[bottom left boxes]</i>. It will also rank the best and worst performing stocks after scan.'," & vbCr & vbLf &
            "                position: 'bottom'                " & vbCr & vbLf &
            "              },                            " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img17'," & vbCr & vbLf &
            "                intro: '<b>Short & Buy calls</b> with target, support or resistance and stop loss levels for day trade signals will be displayed here. You can also backtest the strategy.'," & vbCr & vbLf &
            "                position: 'left'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img19'," & vbCr & vbLf &
            "                intro: 'Many popular technical indicators are available. Multiple indicators can be selected and plotted for comparision. If you have a <span style=\'color: green;\'><b>custom indicator</b></span>, its data can be imported and plotted too.'," & vbCr & vbLf &
            "                position: 'top'                " & vbCr & vbLf &
            "              },  " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img26'," & vbCr & vbLf &
            "                intro: 'Switch between technical and fundamental analysis using this menu. Setup <span style=\'color: blue;\'><b>alerts</b></span> and track several stocks simultaneously. Check status of your portfolio or compare different stocks on the same scale. Read daily financial news live.'," & vbCr & vbLf &
            "                position: 'top'                " & vbCr & vbLf &
            "              },                                       " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img12'," & vbCr & vbLf &
            "                intro: 'This is your <span style=\'color: green;\'><b>watchlist</b></span>. Stocks you wish to <span style=\'color: blue;\'><b>scan</b></span> can be added to this list and kept track of using tables and charts.'," & vbCr & vbLf &
            "                position: 'left'                " & vbCr & vbLf &
            "              }," & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img20'," & vbCr & vbLf &
            "                intro: 'Stocks you have purchased will be listed in your <span style=\'color: blue;\'><b>Portfolio</b></span>. You can add, delete and track your portfolio using the icons above. It will be refreshed automatically with the latest data.'," & vbCr & vbLf &
            "                position: 'left'                " & vbCr & vbLf &
            "              },              " & vbCr & vbLf &
            "              {" & vbCr & vbLf &
            "                element: '#img21'," & vbCr & vbLf &
            "                intro: 'Stocks once sold is added to this <span style=\'color: green;\'><b>tradebook</b></span>. So that ends this tutorial. Type a stock name above to start working, or visit our Youtube channel to know more.'," & vbCr & vbLf &
            "                position: 'left'                " & vbCr & vbLf &
            "              }                                                                                                                                                                                      " & vbCr & vbLf &
            "            ]" & vbCr & vbLf &
            "          });" & vbCr & vbLf & vbCr & vbLf & vbCr & vbLf &
            "          intro.start();" & vbCr & vbLf &
            "      }" & vbCr & vbLf &
            "    </script>" & _
            "<div style='padding-top:" & 413 + 234 & "px'>" & Form13.tabcode & vbCr & vbLf & _
            "<div id='restart' style='position: relative; width: 20px; height: 20px; z-index: 1; left: " & width - 40 & "px; top: -60px'><a onclick='reload()'><b>replay</b></a></div>" & vbCr & vbLf & _
            "</div></body>" & vbCr & vbLf & vbCr & vbLf & _
            "</html>"

            ' The tour starts from the body's onload through startIntro, which hands the step list
            ' to introJs. The replay link sits width - 40 px from the left, so 960 gives 920px.
            ' Clicking it calls reload(), which asks the host through window.external.showdemo()
            ' to show the tour again. The tab menu's padding of 413 + 234 = 647px is summed in VB
            ' before it is pasted.
            Return demotext

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Placeholder while news loads. A spinner centred in the plot area starts at once and runs
    ''' until the page is replaced. Exceptions are swallowed and Nothing is returned.
    ''' </summary>
    Public Function newstab(ByVal width As String, ByVal height As String)
        ' width and height are pasted into the script as bare text. Text that is not numeric still
        ' builds a page, but the svg sizes and the radius become NaN in the browser.
        Try
            ' candlestickcode only names the style passed to mystyle; this page draws just the
            ' spinner.
            Dim candlestickcode = "zoomcode"
            ' For example, 900 by 600 gives an inner area of 840 by 525 after the margins and the
            ' extra 25px. The radius is 525 / 15 = 35, so the ring runs from 24.5 to 31.5px around
            ' the centre at 420, 262.5.
            Dim zoomcode As String = styles.header & styles.mystyle(candlestickcode) & _
            "<body> " & scripts.import & vbNewLine & _
            "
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
    </script>
    <div style='padding-top:63px'>" & Form13.tabcode & "</body></html>"

            ' Unlike statuschart and NormalizedChart, this page draws its spinner unconditionally
            ' as soon as it loads. It defines no loading() or pageLoading() function for the host
            ' to call.
            Return zoomcode

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Shown when no article is selected. Unlike newstab and blankdemo, it carries no tab menu.
    ''' </summary>
    Public Function blankNews(ByVal width As String, ByVal height As String)
        ' Like the other message pages, this one builds no data. A .NET exception while joining
        ' the text is swallowed and the function returns Nothing.
        Try
            Dim candlestickcode = "zoomcode"
            ' The message is centred horizontally at half the inner width and vertically at 50% of
            ' the svg. Its opacity is 0.7, higher than the 0.5 used by blankdemo.
            Dim zoomcode As String = styles.header & styles.mystyle(candlestickcode) & _
                "<body> " & scripts.import & vbNewLine & _
                "
   <script>
      var margin = {top: 20, right: 30, bottom: 30, left: 30},
                width = " & width & " - margin.left - margin.right,
                height = " & height & " - margin.top - margin.bottom - 25;
    
  var svg = d3.select('body').append('svg')
    .attr('width', width + margin.left + margin.right)
    .attr('height', height + margin.top + margin.bottom)
    .append('g')
    .attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');
     
   svg.append('text').style('font-size','18px').style('opacity', '0.7').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle').attr('x',width * 0.5).attr('y','50%').text('Please select a news article above.');
    </script>
</body></html>"

            Return zoomcode

        Catch ex As Exception
        End Try
    End Function

    Private Function JsText(ByVal value As String) As String
        ' Nothing becomes an empty string, so a missing symbol or name shows as blank text instead
        ' of throwing.
        If value Is Nothing Then Return ""
        ' The builder starts at the input's length. Escaped characters grow the output beyond
        ' that, and the builder expands as needed.
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            Select Case c
                ' The backslash is doubled so that text already in the value is not read as the
                ' start of an escape sequence. Each character is handled once, so replacements are
                ' never escaped a second time.
                Case "\"c : sb.Append("\\")
                ' Both quote kinds are escaped, so the result works whichever quote the caller
                ' puts around it; the page builders here use single quotes.
                Case "'"c : sb.Append("\'")
                Case """"c : sb.Append("\""")
                Case "<"c : sb.Append("\u003c")
                Case ">"c : sb.Append("\u003e")
                ' & is escaped in the same way, so no HTML entity text appears in the script
                ' literally.
                Case "&"c : sb.Append("\u0026")
                Case Else
                    ' Characters below 32 and U+2028 and U+2029 end a line inside a JavaScript
                    ' string literal, so each is written as an escape and the literal stays on one
                    ' line.
                    If AscW(c) < 32 OrElse c = ChrW(&H2028) OrElse c = ChrW(&H2029) Then
                        sb.Append("\u").Append(AscW(c).ToString("x4"))
                    Else
                        sb.Append(c)
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Message page shown in place of the tour, with the tab menu below it. Exceptions are
    ''' swallowed and Nothing is returned.
    ''' </summary>
    Public Function blankdemo(ByVal width As String, ByVal height As String)
        ' The body text is fixed; only width and height vary, and they are pasted as bare numbers
        ' into the margin arithmetic.
        Try
            ' candlestickcode only names the style passed to mystyle; this page draws two lines of
            ' text.
            Dim candlestickcode = "zoomcode"
            ' The two messages are centred at half the inner width, at 50% and 55% of the svg
            ' height. For example, a height of 600 places them at 300 and 330px.
            Dim zoomcode As String = styles.header & styles.mystyle(candlestickcode) & _
            "<body> " & scripts.import & vbNewLine & _
            "
    <script>
      var margin = {top: 20, right: 30, bottom: 30, left: 30},
                width = " & width & " - margin.left - margin.right,
                height = " & height & " - margin.top - margin.bottom - 25;
    
  var svg = d3.select('body').append('svg')
    .attr('width', width + margin.left + margin.right)
    .attr('height', height + margin.top + margin.bottom)
  .append('g')
    .attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');
     
   svg.append('text').style('font-size','18px').style('opacity', '0.5').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle').attr('x',width * 0.5).attr('y','50%').text('Screen size is not large enough to display demo.');
   svg.append('text').style('font-size','18px').style('opacity', '0.5').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle').attr('x',width * 0.5).attr('y','55%').text('Please view LorveRio Youtube channel.');

    </script>
    <div style='padding-top:63px'>" & Form13.tabcode & "</body></html>"

            ' The tab menu follows the messages behind a 63px top padding, the same padding
            ' newstab uses.
            Return zoomcode

        Catch ex As Exception
        End Try
    End Function
End Module
