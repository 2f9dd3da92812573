''' <summary>
''' Builds the JavaScript setup text for a d3/techan stock chart and returns it from setcanvas. The
''' layout depends on which of five names the caller passes: a scrolling price chart with a brush
''' navigator, the same chart with one or two indicator panes stacked below, a plain candlestick
''' chart, or a zoomable chart. Every layout is sized from the current size of Form13's WebBrowser2
''' and shaped by settings read from Form13: data period, percent crosshair, curve drawing,
''' moving-average counts and indicator choices. Shared pieces are worked out first, including date
''' formats, tick settings, the crosshair and the curve-drawing script; then one branch splices them
''' into its template and returns. Any other name falls past every branch, and the function returns
''' Nothing.
''' </summary>
Module canvas
    '########################
    '## setcanvas function ##
    '########################
    Public Function setcanvas(mycode As String)


        ' Date format strings for d3. datefrom feeds d3.timeParse, so the date text in the data
        ' must match it exactly or d3 yields null for that row. datetto formats the bottom
        ' crosshair time label and datetop formats the top one.
        Dim datefrom As String
        Dim datetto As String
        Dim datetop As String
        ' Holds the browser control's width minus 35 as text, so a 1035-pixel-wide control gives
        ' "1000". It is later compared with 500 and spliced into the script as the base of the
        ' JavaScript width, and Visual Basic converts it back to a number wherever arithmetic or
        ' comparison needs one.
        Dim winwid As String
        ' Percentage of the usable height given to the price pane in the scroll layout; only the
        ' scrollcandlecode branch reads it.
        Dim bigwindow As Integer = 80
        ' Stays empty unless Form13.percent is 0 or 1. It is spliced after "var crosshair = " in
        ' the scroll, one-indicator and two-indicator templates.
        Dim crosshair As String = ""
        ' Tick settings are JavaScript method chains appended straight after an axis constructor,
        ' so each must start with a dot or be empty. firsttickgap goes on the navigator axis
        ' xAxis2, and secondtickgap goes on the main bottom and top axes.
        Dim firsttickgap As String
        Dim secondtickgap As String
        ' heightmargin ends up as the .width() of the left and right price annotations and the
        ' bottom time annotation. heightmargin2 sets the width of the top time annotation only.
        Dim heightmargin As String
        ' Top edge, in pixels, of the brush extent in the scroll layout.
        Dim hold As String
        Dim heightmargin2 As String
        ' Browser control height minus 75, as text; every layout derives its pane heights from it.
        ' A 675-pixel-high control gives "600".
        Dim windowsheight As String
        ' Freehand-drawing script inserted right after the svg element in the three scrolling
        ' layouts; it stays empty unless drawing is switched on.
        Dim legendsetting As String = ""
        ' Moving-average line script for the scroll layout. The indicator layouts build their own
        ' movingaverageline instead.
        Dim mavalueline As String
        Dim canvassettings As String
        ' Set only in the two-indicator branch, to "1" or "0", and appended to "y" to choose the
        ' scale for the williams plot. Left as Nothing it adds nothing, so the plot binds to the
        ' price scale y.
        Dim indicator1height As String
        ' Templates for the two simple layouts, returned as built.
        Dim candlecode As String
        Dim zoomcode As String

        '########################
        '## Width setting value #
        '########################
        winwid = Form13.WebBrowser2.Width - 35

        '#############################
        '## Windowds height setting ##
        '#############################
        windowsheight = Form13.WebBrowser2.Height - 75


        '##################################################
        '## Setting time for the data source plot base on#
        '## Intraday                                     ##
        '##################################################
        If Form13.pdata = "Intraday" Then

            ' Intraday parse format: day, abbreviated month name and four-digit year, then 12-hour
            ' time with a dot between minutes and seconds and an AM/PM marker. Incoming date
            ' strings must follow this exact shape.
            datefrom = "%d-%b-%Y %I:%M.%S %p"

            ' The bottom crosshair label shows the same full timestamp that was parsed.
            datetto = "%d-%b-%Y %I:%M.%S %p"

            ' The top label omits the year; its box gets the narrower heightmargin2 width set
            ' below.
            datetop = "%d-%b %I:%M.%S %p"

            ' The navigator axis asks d3 for about six ticks labelled with day and abbreviated
            ' month. d3 treats the count as a hint, so the real number can differ.
            firsttickgap = ".ticks(6).tickFormat(d3.timeFormat('%d-%b'))"

            ' The main bottom and top axes ask for about six ticks labelled with hour and minute
            ' only, since the crosshair labels carry the date.
            secondtickgap = ".ticks(6).tickFormat(d3.timeFormat('%I:%M'))"

            ' 130-pixel boxes for the price labels and the bottom time label, paired with the long
            ' intraday timestamp.
            heightmargin = "130"

            ' 115-pixel box for the top time label, which is shorter because it has no year.
            heightmargin2 = "115"
        Else

            ' Daily data: day, abbreviated month and year separated by spaces. The same pattern is
            ' used for parsing and for both crosshair labels.
            datefrom = "%d %b %Y"

            datetto = "%d %b %Y"

            datetop = "%d %b %Y"

            ' winwid is text, so this compares its numeric value with 500. A control 535 px wide
            ' gives winwid 500, which is not above 500, so the navigator axis is limited to about
            ' four ticks. Wider controls keep d3's default tick count.
            If winwid > 500 Then
                firsttickgap = ""
            Else
                firsttickgap = ".ticks(4)"
            End If

            ' The daily main axes ask for about five ticks and keep d3's default date labels.
            secondtickgap = ".ticks(5)"

            ' Daily labels are short, so the price and bottom-time boxes and the top-time box are
            ' all 75 px wide.
            heightmargin = "75"

            heightmargin2 = "75"
        End If

        ' Form13.percent selects the crosshair's labels. At 0 the x side shows bottom and top time
        ' and the y side shows left and right price plus volume. Every scrolling template declares
        ' all the annotations named in both variants, so either string resolves there.
        If Form13.percent = 0 Then
            ' The plain crosshair has no day-count or percentage label.
            crosshair = "techan.plot.crosshair().xScale(x).yScale(y).xAnnotation([timeAnnotation, timeTopAnnotation]).yAnnotation([ohlcAnnotation, ohlcRightAnnotation, volumeAnnotation]).on('enter', enter).on('out', out).on('move', move);"
        ElseIf Form13.percent = 1 Then
            ' This variant adds daysAnnotation to the time labels and percentAnnotation to the
            ' value labels. The percentage label reads the percent scale, a copy of y, and formats
            ' it with a sign and two decimals.
            crosshair = "techan.plot.crosshair().xScale(x).yScale(y).xAnnotation([timeAnnotation, timeTopAnnotation, daysAnnotation]).yAnnotation([ohlcAnnotation, ohlcRightAnnotation, volumeAnnotation, percentAnnotation]).on('enter', enter).on('out', out).on('move', move);"
        End If

        ' Form13.drawcurve = 1 switches on freehand drawing: a basis-curve line generator plus a
        ' drag behaviour on a new group.
        If Form13.drawcurve = 1 Then
            ' Redeclares svg as a child group that carries the drag behaviour, so it must be
            ' spliced right after the svg element is created. Every later append in the template
            ' then lands inside that group: the canvas group, the coordinate text, context and
            ' focus. Each drag starts with a subject of two identical points at the pointer, and
            ' the script it ends up in must define dragstarted.
            legendsetting = "var line = d3.line().curve(d3.curveBasis); " & vbNewLine & vbNewLine & "         var svg = svg.append('g').call(d3.drag().container(function() { return this; }).subject(function() { var p = [d3.event.x, d3.event.y]; return [p, p]; }).on('start', dragstarted));"
        Else
            legendsetting = ""
        End If

        ' Scroll layout: one price pane taking bigwindow percent of the height, with a navigator
        ' strip below it that a brush drives.
        If mycode = "scrollcandlecode" Then

            ' Starts empty so that no moving-average line is declared when neither count is 1 or
            ' 2.
            mavalueline = ""
            ' Chart height in pixels, stored as text. CInt rounds windowsheight * 80 / 100 to the
            ' nearest integer, with halves going to the even neighbour. With windowsheight "600",
            ' 600 * 80 / 100 = 480, stored as "480"; 601 gives 480.8, which rounds to 481.
            Dim bigwindowsetting As String = CInt((windowsheight * bigwindow) / 100)

            ' Multiplier that places the navigator's bottom below the price pane: 1.05 + (1 -
            ' 0.8), about 1.25. It is formatted with the invariant culture so the decimal
            ' separator is a dot, as JavaScript requires. Under a culture with decimal commas the
            ' height2 expression in the script would not parse.
            Dim bbsmaldistance As String = (1.05 + (1 - (bigwindow / 100))).ToString(System.Globalization.CultureInfo.InvariantCulture)

            ' Brush top edge: 38 pixels above the chart-height figure, so 480 - 38 = 442. Inside
            ' the script the pane height is that figure minus 40 for the top and bottom margins
            ' (440), so the brush starts 2 px below the bottom of the price pane. It ends at
            ' height2 - 20.
            hold = bigwindowsetting - 38

            '########################################
            '## Draw movingaverage line one for Ema #
            '########################################

            If Form13.emacount = 1 Then

                ' One EMA: valueline3 maps each row's date and ema1 onto the price scales x and y.
                mavalueline = "var valueline3 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.ema1); });"
            ElseIf Form13.emacount = 2 Then

                ' Two EMAs: valueline3 draws ema1 and valueline4 draws ema2, both on the price
                ' scale.
                mavalueline = "var valueline3 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.ema1); });  " & vbNewLine & vbNewLine & _
                               "    var	valueline4 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.ema2); });"
            End If

            '########################################
            '## Draw movingaverage line one for Sma #
            '########################################

            If Form13.smacount = 1 Then
                ' The SMA settings are checked after the EMA ones and write the same variable with
                ' the same valueline3 and valueline4 names. An SMA count of 1 or 2 therefore
                ' replaces any EMA lines chosen above.
                mavalueline = "var valueline3 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.sma1); });"

            ElseIf Form13.smacount = 2 Then

                ' Two SMAs: sma1 on valueline3 and sma2 on valueline4.
                mavalueline = "var valueline3 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.sma1); });  " & vbNewLine & vbNewLine & _
                               "    var	valueline4 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.sma2); });"
            End If


            ' Script template for the scroll layout. With winwid 1000 and bigwindowsetting 480:
            ' width = 1000 - 55 - 40 = 905, height = 480 - 20 - 20 = 440, and height2 = 440 * 1.25
            ' = 550. So y covers 440 to 0, the navigator scale y2 covers 550 to 465 (a 25 px gap),
            ' and the svg is 590 px tall. The scales still have d3's default 0-to-1 domain when
            ' yVolume, the clip rectangles and percent are built. Volume therefore fills the
            ' bottom fifth of the price pane, and both clips span exactly that pane.
            canvassettings = "" & vbNewLine & _
            "    var margin = {top: 20, right: 40, bottom: 20, left: 55}," & vbNewLine & _
            "        margin2 = {top: 420, right: 40, bottom: 20, left: 0}," & vbNewLine & _
            "        width = " & winwid & " - margin.left - margin.right," & vbNewLine & _
            "        height = " & bigwindowsetting & " - margin.top - margin.bottom," & vbNewLine & _
            "        height2 = height * " & bbsmaldistance & ";" & vbNewLine & vbNewLine & _
            "    var parseDate = d3.timeParse('" & datefrom & "');" & vbNewLine & vbNewLine & _
            "    var options = { year: 'numeric', month: 'short', day: '2-digit' };" & vbNewLine & vbNewLine & _
            "    var x = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
            "    var y = d3.scaleLinear().range([height, 0]);" & vbNewLine & vbNewLine & _
            "    var x2 = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
            "    var y2 = d3.scaleLinear().range([height2, height+25]);" & vbNewLine & vbNewLine & _
            "    var dx = d3.scaleLinear().range([0, width]);" & vbNewLine & vbNewLine & _
            "    var percent = y.copy();" & vbNewLine & vbNewLine & _
            "    var candlestick = techan.plot.candlestick().xScale(x).yScale(y);   " & vbNewLine & vbNewLine & _
            "    var close = techan.plot.close().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
            "    var ohlc = techan.plot.ohlc().xScale(x).yScale(y);            " & vbNewLine & vbNewLine & _
            "    var yVolume = d3.scaleLinear().range([y(0), y(0.2)]);" & vbNewLine & vbNewLine & _
            "    var ichimoku = techan.plot.ichimoku().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
            "    var bollinger = techan.plot.bollinger().xScale(x).yScale(y);  " & vbNewLine & vbNewLine & _
            "    var atrtrailingstop = techan.plot.atrtrailingstop().xScale(x).yScale(y);" & vbNewLine & _
            "    " & vbNewLine & _
            "    var volume = techan.plot.volume().accessor(candlestick.accessor()).xScale(x).yScale(yVolume);" & vbNewLine & vbNewLine & _
            "    var heikinashi = techan.plot.heikinashi().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
            "    var heikinashiIndicator = techan.indicator.heikinashi();" & vbNewLine & vbNewLine & _
            "    var volumeAxis = d3.axisRight(yVolume).ticks(3).tickFormat(d3.format(',.3s'));" & vbNewLine & vbNewLine & _
            "    var volumeAnnotation = techan.plot.axisannotation().axis(volumeAxis).orient('right').width(35);      " & vbNewLine & vbNewLine & _
            "    var xAxis = d3.axisBottom(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
            "    var xTopAxis = d3.axisTop(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
            "    var yAxis = d3.axisLeft(y);" & vbNewLine & vbNewLine & _
            "    var yRightAxis = d3.axisRight(y);" & vbNewLine & vbNewLine & _
            "    var xAxis2 = d3.axisBottom(x2)" & firsttickgap & ";     " & vbNewLine & _
            "    var yAxis2 = d3.axisLeft(y2).ticks(3);" & vbNewLine & _
            "    var y2RightAxis = d3.axisRight(y2).ticks(3);" & vbNewLine & vbNewLine & _
            "    var percentAxis = d3.axisRight(percent);" & vbNewLine & vbNewLine & _
            "    var daysAxis = d3.axisBottom(dx);" & vbNewLine & _
            "    " & vbNewLine & _
            "    var	valueline = d3.line().x(function(d) { return x2(d.date); }).y(function(d) { return y2(d.close); });" & vbNewLine & vbNewLine & _
            "   var nextsignalline = d3.line()" & vbNewLine & _
            "	.x(function(d) { return x(d.date); })" & vbNewLine & _
            "	.y(function(d) { return y(d.next); });   " & vbNewLine & vbNewLine & _
            "   var stoplossline = d3.line()" & vbNewLine & _
            "	.x(function(d) { return x(d.date); })" & vbNewLine & _
            "	.y(function(d) { return y(d.stpl); });  " & vbNewLine & vbNewLine & _
            "   var targetline = d3.line()" & vbNewLine & _
            "	.x(function(d) { return x(d.date); })" & vbNewLine & _
            "	.y(function(d) { return y(d.tgt); });" & vbNewLine & vbNewLine & _
            "    " & mavalueline & vbNewLine & vbNewLine & _
            "    var ohlcAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left').format(d3.format(',.2f')).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
            "    var textAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left');       " & vbNewLine & vbNewLine & _
            "    var ohlcRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
            "    var SUPERRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
            "    var timeAnnotation = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height]);" & vbNewLine & vbNewLine & _
            "    var timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('" & datetop & "')).width(" & heightmargin2 & ");" & vbNewLine & vbNewLine & _
            "    var daysAnnotation = techan.plot.axisannotation().axis(daysAxis).orient('top').translate([0, height]);" & vbNewLine & vbNewLine & _
            "    var percentAnnotation = techan.plot.axisannotation().axis(percentAxis).orient('right').format(d3.format('+.2%')).translate([width, 15]);   " & vbNewLine & _
            "    " & vbNewLine & _
            "    var supstance = techan.plot.supstance().xScale(x).yScale(y).on('mouseenter', dragenter).on('drag', drag);   " & vbNewLine & _
            "    " & vbNewLine & _
            "    var trendline = techan.plot.trendline().xScale(x).yScale(y).on('mouseenter', trendenter).on('drag', dragText);   " & vbNewLine & _
            "    " & vbNewLine & _
            "    var tradearrow = techan.plot.tradearrow().xScale(x).yScale(y).orient(function(d) { if (d.type == 'buy') {return 'up'} else if (d.type == 'sell') {return 'down'} else if (d.type == 'hold') {return 'up'}}).on('mouseenter', arrowenter).on('mouseout', out);           " & vbNewLine & vbNewLine & _
            "    var crosshair = " & crosshair & vbNewLine & vbNewLine & _
            "    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height2 + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
            "   " & legendsetting & vbNewLine & vbNewLine & _
            "    var canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height2 + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')'); " & vbNewLine & _
            "    " & vbNewLine & _
            "    var radius = Math.min(width, height) / 15;" & vbNewLine & _
            "    var tau = 3 * Math.PI;      " & vbNewLine & _
            "    var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0);" & vbNewLine & vbNewLine & _
            "    var coordsText = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', 15);" & vbNewLine & _
            "  " & vbNewLine & _
            "    var brush = d3.brushX().extent([[0, " & hold & "], [width, height2-20]]).on('end', brushed);  " & vbNewLine & _
            "   " & vbNewLine & _
            "    var context = svg.append('g').attr('class', 'context').attr('transform', 'translate(' + margin2.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
            "    context.append('g').attr('class', 'pane'); " & vbNewLine & _
            "                             " & vbNewLine & _
            "    var focus = svg.append('g').attr('class', 'focus');" & vbNewLine & vbNewLine & _
            "    focus.append('clipPath').attr('id', 'clip').append('rect').attr('x', 0).attr('y', y(1)).attr('width', width).attr('height', y(0) - y(1));" & vbNewLine & vbNewLine & _
            "    focus.append('clipPath').attr('id', 'substanceclip').append('rect').attr('x', -margin.left).attr('y', y(1)).attr('width', width + margin.left + margin.left).attr('height', y(0) - y(1));" & vbNewLine & vbNewLine & _
            "    focus.append('g').attr('class', 'volume').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
            "    focus.append('g').attr('class', 'candlestick').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
            "    focus.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height + ')');" & vbNewLine

            ' The returned text only declares scales, plots and groups. The script it runs in must
            ' define the handlers it names: enter, out, move, dragenter, drag, trendenter,
            ' dragText, arrowenter and brushed.
            Return canvassettings


        ElseIf mycode = "oneindicatorcode" Then

            ' Local line-script holders for this layout. overindicatoryaxis stays Nothing when
            ' indicator1 matches no branch below, and & then joins it as empty text.
            Dim movingaverageline As String = ""
            Dim canvassetting As String
            ' Percentage of windowsheight given to the price pane in this layout.
            Dim ohlcdomainvalue As Integer
            Dim overindicatoryaxis As String

            ' indicator1 selects which data fields are drawn in the single indicator pane, always
            ' against its scale y1, as valueline2. Two-line indicators add valueline21. Any other
            ' value, for example 5, 6, 10 or 11, declares no line here.
            If Form13.indicator1 = 1 Then

                ' Draws the franklin field plus a second line from the zero field on the same
                ' scale.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.franklin); });  	" & vbNewLine & vbNewLine & _
                                 "     var valueline21 = d3.line()" & vbNewLine & _
                                 "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.zero); });"

            ElseIf Form13.indicator1 = 2 Then

                ' A single line from the rsi field.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                    "	.y(function(d) { return y1(d.rsi); });"

            ElseIf Form13.indicator1 = 3 Then


                ' Two lines, from the fast and slow fields.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.fast); });  	" & vbNewLine & vbNewLine & _
                                 "     var valueline21 = d3.line()" & vbNewLine & _
                                 "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.slow); });"

            ElseIf Form13.indicator1 = 4 Then

                ' Custom indicator with one series: customindicator 0 and 1 both draw custom1
                ' only. Values other than 0, 1 and 2 leave overindicatoryaxis as Nothing.
                If Form13.customindicator = 0 Or Form13.customindicator = 1 Then

                    overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                       "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                       "	.y(function(d) { return y1(d.custom1); });"

                ElseIf Form13.customindicator = 2 Then

                    ' Custom indicator with two series: custom1 on valueline2 and custom2 on
                    ' valueline21.
                    overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y1(d.custom1); });  	" & vbNewLine & vbNewLine & _
                                      "     var valueline21 = d3.line()" & vbNewLine & _
                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y1(d.custom2); });"
                End If

            ElseIf Form13.indicator1 = 7 Then

                ' Two lines, from the macd and signal fields.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y1(d.macd); });  	" & vbNewLine & vbNewLine & _
                                     "     var valueline21 = d3.line()" & vbNewLine & _
                                     "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y1(d.signal); });"
            ElseIf Form13.indicator1 = 8 Then

                ' The aroon field plus a second line from the zero field.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                        "	.y(function(d) { return y1(d.aroon); });" & vbNewLine & vbNewLine & _
                                         "     var valueline21 = d3.line()" & vbNewLine & _
                                         "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                          "	.y(function(d) { return y1(d.zero); });"


            ElseIf Form13.indicator1 = 9 Then

                '###########################
                '## Mfi indicator setting ##
                '###########################
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                    "	.y(function(d) { return y1(d.mfi); });"
            ElseIf Form13.indicator1 = 12 Then
                ' The roc field plus a second line from the zero field.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                       "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                       "	.y(function(d) { return y1(d.roc); });" & vbNewLine & vbNewLine & _
                                        "     var valueline21 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                         "	.y(function(d) { return y1(d.zero); });"

            ElseIf Form13.indicator1 = 13 Then
                ' A single line from the cmf field.
                overindicatoryaxis = "var valueline2 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                        "	.y(function(d) { return y1(d.cmf); });"
            End If

            '########################################
            '## Draw movingaverage line one for Ema #
            '########################################

            If Form13.emacount = 1 Then

                ' Same moving-average choice as in the scroll layout, kept in this branch's own
                ' variable and drawn on the price scale y.
                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y(d.ema1); });"

            ElseIf Form13.emacount = 2 Then

                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y(d.ema1); });  " & vbNewLine & vbNewLine & _
                               "    var	valueline4 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.ema2); });"

            End If

            '########################################
            '## Draw movingaverage line one for Sma #
            '########################################

            If Form13.smacount = 1 Then

                ' As in the scroll layout, the SMA choice overrides any EMA lines set just above.
                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y(d.sma1); });"

            ElseIf Form13.smacount = 2 Then

                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                   "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                   "	.y(function(d) { return y(d.sma1); });  " & vbNewLine & vbNewLine & _
                             "    var	valueline4 = d3.line()" & vbNewLine & _
                             "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                             "	.y(function(d) { return y(d.sma2); });"
            End If

            '#########################
            '## Empty ohlc spacing  ##
            '#########################
            ohlcdomainvalue = "50"

            ' Below 630 px of usable height, the price pane gets 49 percent instead of 50.
            ' ohlcdomainvalue is an Integer assigned from text, so the quoted literals are
            ' converted on assignment.
            If windowsheight < 630 Then
                ohlcdomainvalue = "49"
            End If

            ' Heights here are absolute pixel positions, not reduced by margins. height = Round(wh
            ' * p / 100); height1 adds Round(wh * 0.3), and height2 adds Round(wh * 0.15). With
            ' windowsheight 700 and p = 50 this gives 350, 560 and 665; with 600 and p = 49 it
            ' gives 294, 474 and 564. y1 maps the indicator pane from height + 25 down to height1,
            ' y2 maps the navigator from height1 + 25 to height2, and the brush spans height1 to
            ' height2 - 20. Math.Round sends halves to the even neighbour.
            canvassetting = "" & vbNewLine & _
                                "    var margin = {top: 20, right: 40, bottom: 20, left: 55}," & vbNewLine & _
                                "        margin1 = {top: 220, right: 40, bottom: 20, left: 1},    " & vbNewLine & _
                                "        margin2 = {top: 420, right: 40, bottom: 20, left: 1}," & vbNewLine & _
                                "        width = " & winwid & " - margin.left - margin.right;" & vbNewLine & vbNewLine & _
                                "        height = " & Math.Round(windowsheight * (ohlcdomainvalue / 100)) & "," & vbNewLine & _
                                "        height1 = " & Math.Round(windowsheight * (ohlcdomainvalue / 100)) + Math.Round(windowsheight * 0.3) & ",        " & vbNewLine & _
                                "        height2 = " & Math.Round(windowsheight * (ohlcdomainvalue / 100)) + Math.Round(windowsheight * 0.3) + Math.Round(windowsheight * 0.15) & "; " & vbNewLine & vbNewLine & _
                                "    var parseDate = d3.timeParse('" & datefrom & "');" & vbNewLine & vbNewLine & _
                                "    var options = { year: 'numeric', month: 'short', day: '2-digit' };" & vbNewLine & _
                                "    //var options = { month: 'short', day: '2-digit', hour: 'numeric', minute: '2-digit', second: '2-digit' };" & vbNewLine & vbNewLine & _
                                "    var x = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
                                "    var x2 = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
                                "    var y = d3.scaleLinear().range([height, 0]);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var y1 = d3.scaleLinear().range([height1, height+25]);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var y2 = d3.scaleLinear().range([height2, height1+25]);" & vbNewLine & vbNewLine & _
                                "    var dx = d3.scaleLinear().range([0, width]);" & vbNewLine & vbNewLine & _
                                "    var percent = y.copy();" & vbNewLine & vbNewLine & _
                                "    var candlestick = techan.plot.candlestick().xScale(x).yScale(y);      " & vbNewLine & vbNewLine & _
                                "    var close = techan.plot.close().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                                "    var ohlc = techan.plot.ohlc().xScale(x).yScale(y);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var yVolume = d3.scaleLinear().range([y(0), y(0.2)]);" & vbNewLine & vbNewLine & _
                                "    var williams = techan.plot.williams().xScale(x).yScale(y1);" & vbNewLine & vbNewLine & _
                                "    var adx = techan.plot.adx().xScale(x).yScale(y1);" & vbNewLine & vbNewLine & _
                                "    var rsi = techan.plot.rsi().xScale(x).yScale(y1);" & vbNewLine & vbNewLine & _
                                "    var macd = techan.plot.macd().xScale(x).yScale(y1);" & vbNewLine & vbNewLine & _
                                "    var ichimoku = techan.plot.ichimoku().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                                "    var bollinger = techan.plot.bollinger().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                                "    var atr = techan.plot.atr().xScale(x).yScale(y1);" & vbNewLine & vbNewLine & _
                                "    var atrtrailingstop = techan.plot.atrtrailingstop().xScale(x).yScale(y);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var volume = techan.plot.volume().accessor(candlestick.accessor()).xScale(x).yScale(yVolume);    " & vbNewLine & vbNewLine & _
                                "    var heikinashi = techan.plot.heikinashi().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                                "    var heikinashiIndicator = techan.indicator.heikinashi();" & vbNewLine & _
                                "                 " & vbNewLine & _
                                "    var volumeAxis = d3.axisRight(yVolume).ticks(3).tickFormat(d3.format(',.3s'));   " & vbNewLine & _
                                "            " & vbNewLine & _
                                "    var volumeAnnotation = techan.plot.axisannotation().axis(volumeAxis).orient('right').width(35);      " & vbNewLine & vbNewLine & _
                                "    var xAxis = d3.axisBottom(x)" & secondtickgap & ";" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var xAxis2 = d3.axisBottom(x2)" & firsttickgap & ";" & vbNewLine & vbNewLine & _
                                "    var xTopAxis = d3.axisTop(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
                                "    var yAxis = d3.axisLeft(y);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var yAxis1 = d3.axisLeft(y1).ticks(5); " & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var yAxis2 = d3.axisLeft(y2).ticks(3);" & vbNewLine & vbNewLine & _
                                "    var yRightAxis = d3.axisRight(y);" & vbNewLine & vbNewLine & _
                                "    var y1RightAxis = d3.axisRight(y1).ticks(5);" & vbNewLine & vbNewLine & _
                                "    var y2RightAxis = d3.axisRight(y2).ticks(3);" & vbNewLine & vbNewLine & _
                                "    var percentAxis = d3.axisRight(percent);" & vbNewLine & _
                                "    //var percentAxis = d3.axisRight(percent).tickFormat(d3.format('+.1%'));" & vbNewLine & vbNewLine & _
                                "    var daysAxis = d3.axisBottom(dx);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var	valueline = d3.line()" & vbNewLine & _
                                "	.x(function(d) { return x2(d.date); })" & vbNewLine & _
                                "	.y(function(d) { return y2(d.close); });	" & vbNewLine & vbNewLine & _
                                "   var nextsignalline = d3.line()" & vbNewLine & _
                                "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                "	.y(function(d) { return y(d.next); });  " & vbNewLine & vbNewLine & _
                                "   var stoplossline = d3.line()" & vbNewLine & _
                                "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                "	.y(function(d) { return y(d.stpl); });  " & vbNewLine & vbNewLine & _
                                "   var targetline = d3.line()" & vbNewLine & _
                                "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                "	.y(function(d) { return y(d.tgt); });  " & vbNewLine & vbNewLine & _
                                "   " & movingaverageline & vbNewLine & vbNewLine & _
                                "   " & overindicatoryaxis & vbNewLine & vbNewLine & _
                                "    var ohlcAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left').format(d3.format(',.2f')).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                                "    var textAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left');       " & vbNewLine & vbNewLine & _
                                "    var ohlcRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                                "    var SUPERRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                                "    var timeAnnotation = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height]);" & vbNewLine & vbNewLine & _
                                "    var timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('" & datetop & "')).width(" & heightmargin2 & ");" & vbNewLine & vbNewLine & _
                                "    var daysAnnotation = techan.plot.axisannotation().axis(daysAxis).orient('top').translate([0, height]);" & vbNewLine & vbNewLine & _
                                "    var percentAnnotation = techan.plot.axisannotation().axis(percentAxis).orient('right').format(d3.format('+.2%')).translate([width, 15]).width(47);     " & vbNewLine & vbNewLine & _
                                "    var supstance = techan.plot.supstance().xScale(x).yScale(y).on('mouseenter', dragenter).on('drag', drag);" & vbNewLine & vbNewLine & _
                                "    var trendline = techan.plot.trendline().xScale(x).yScale(y).on('mouseenter', trendenter).on('drag', dragText); " & vbNewLine & vbNewLine & _
                                "    var tradearrow = techan.plot.tradearrow().xScale(x).yScale(y).orient(function(d) { if (d.type == 'buy') {return 'up'} else if (d.type == 'sell') {return 'down'} else if (d.type == 'hold') {return 'up'}}).on('mouseenter', arrowenter).on('mouseout', out); " & vbNewLine & vbNewLine & _
                                "    var crosshair = " & crosshair & "    " & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var ohlcAnnotation1 = techan.plot.axisannotation().axis(yAxis1).orient('left').format(d3.format(',.2f'));" & vbNewLine & _
                                " " & vbNewLine & _
                                "    var ohlcRightAnnotation1 = techan.plot.axisannotation().axis(y1RightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]);" & vbNewLine & vbNewLine & _
                                "    var timeAnnotation1 = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height1]);" & vbNewLine & vbNewLine & _
                                "    var crosshair1 = techan.plot.crosshair().xScale(x).yScale(y1).xAnnotation([timeAnnotation1]).yAnnotation([ohlcAnnotation1, ohlcRightAnnotation1]).on('enter', enter).on('out', out).on('move', move);" & vbNewLine & vbNewLine & _
                                "    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height2 + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
                                "   " & legendsetting & vbNewLine & vbNewLine & _
                                "    var canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height2 + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')'); " & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var radius = Math.min(width, height) / 15;" & vbNewLine & _
                                "    var tau = 3 * Math.PI;      " & vbNewLine & _
                                "    var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0);" & vbNewLine & vbNewLine & _
                                "    var coordsText = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', 15);" & vbNewLine & vbNewLine & _
                                "    var coordsText1 = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', height+35);" & vbNewLine & _
                                "    " & vbNewLine & _
                                "    var brush = d3.brushX().extent([[0, height1], [width, height2-20]]).on('end', brushed);  " & vbNewLine & _
                                "   " & vbNewLine & _
                                "    var context = svg.append('g').attr('class', 'context').attr('transform', 'translate(' + margin2.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
                                "    context.append('g').attr('class', 'pane');                  " & vbNewLine & _
                                "            " & vbNewLine & _
                                "    var focus = svg.append('g').attr('class', 'focus');" & vbNewLine & vbNewLine & _
                                "    focus.append('clipPath').attr('id', 'clip').append('rect').attr('x', 0).attr('y', y(1)).attr('width', width).attr('height', y(0) - y(1));" & vbNewLine & _
                                "            " & vbNewLine & _
                                "    focus.append('clipPath').attr('id', 'clip1').append('rect').attr('x', 0).attr('y', y1(1)).attr('width', width).attr('height', y(0) - y(1));  " & vbNewLine & vbNewLine & _
                                "    focus.append('clipPath').attr('id', 'substanceclip').append('rect').attr('x', -margin.left).attr('y', y(1)).attr('width', width + margin.left + margin.left).attr('height', y(0) - y(1));     " & vbNewLine & vbNewLine & _
                                "    focus.append('g').attr('class', 'volume').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
                                "    focus.append('g').attr('class', 'candlestick').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
                                "    focus.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height1 + ')');" & vbNewLine

            ' In this layout the williams, adx, rsi, macd and atr plots all share y1, whichever
            ' indicator is chosen. A second crosshair, crosshair1, carries that pane's own price
            ' and time labels, the latter placed at height1.
            Return canvassetting

        End If

        ' Price-pane percentage read only by the twoindicatorcode template. It is assigned from
        ' text into an Integer.
        Dim highindicatorrefine As Integer
        highindicatorrefine = "45"

        ' Same 630-pixel threshold as the one-indicator layout; here it trims the price pane to 44
        ' percent.
        If windowsheight < 630 Then
            highindicatorrefine = "44"
        End If

        ' Two-indicator layout, from top to bottom: the price pane, indicator2's pane on scale y0,
        ' indicator1's pane on y1, then the navigator on y2.
        If mycode = "twoindicatorcode" Then

            Dim movingaverageline As String = ""
            Dim canvassetting As String
            ' higherdomain, higherdomain1, higherdomain2 and rsidomain work like indicator1height:
            ' each holds "0" or "1" and is appended to "y" in the template. They bind the adx,
            ' atr, macd and rsi plots to y0 or y1; left as Nothing, the plot binds to the price
            ' scale y.
            Dim higherdomain As String
            Dim higherdomain1 As String
            Dim higherdomain2 As String
            Dim rsidomain As String
            Dim overindicatoryaxis As String
            Dim macdbbindicator2yaxis As String


            ' indicator1 fills the lower indicator pane. Its lines are named valueline1 and
            ' valueline11 and are drawn on y1.
            If Form13.indicator1 = 1 Then

                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                 "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.franklin); });  	" & vbNewLine & vbNewLine & _
                                 "     var valueline11 = d3.line()" & vbNewLine & _
                                 "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.zero); });"

            ElseIf Form13.indicator1 = 2 Then

                ' Routes the techan rsi plot to y1, in addition to declaring the rsi line.
                rsidomain = "1"
                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                    "	.y(function(d) { return y1(d.rsi); });"

            ElseIf Form13.indicator1 = 3 Then

                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                 "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.fast); });  	" & vbNewLine & vbNewLine & _
                                 "     var valueline11 = d3.line()" & vbNewLine & _
                                 "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y1(d.slow); });"

            ElseIf Form13.indicator1 = 4 Then

                If Form13.customindicator = 0 Or Form13.customindicator = 1 Then

                    overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                       "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                       "	.y(function(d) { return y1(d.custom1); });"


                ElseIf Form13.customindicator = 2 Then

                    overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                     "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                     "	.y(function(d) { return y1(d.custom1); });  	" & vbNewLine & vbNewLine & _
                                    "     var valueline11 = d3.line()" & vbNewLine & _
                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                    "	.y(function(d) { return y1(d.custom2); });"

                End If

                ' Routes the williams plot to y1. This is set for every customindicator value,
                ' including those that declare no line.
                indicator1height = "1"

            ElseIf Form13.indicator1 = 5 Then

                ' Value 5 declares no line; it only routes the adx plot to y1.
                higherdomain = "1"

            ElseIf Form13.indicator1 = 7 Then

                ' Routes the macd plot to y1 alongside the macd and signal lines.
                higherdomain2 = "1"
                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y1(d.macd); });  	" & vbNewLine & vbNewLine & _
                                     "     var valueline11 = d3.line()" & vbNewLine & _
                                     "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y1(d.signal); });"

            ElseIf Form13.indicator1 = 8 Then
                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                        "	.y(function(d) { return y1(d.aroon); });" & vbNewLine & vbNewLine & _
                                                         "     var valueline11 = d3.line()" & vbNewLine & _
                                                         "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                          "	.y(function(d) { return y1(d.zero); });"

            ElseIf Form13.indicator1 = 9 Then
                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                        "	.y(function(d) { return y1(d.mfi); });"

            ElseIf Form13.indicator1 = 10 Then

                ' Value 10 declares no line; it only routes the atr plot to y1.
                higherdomain1 = "1"

            ElseIf Form13.indicator1 = 12 Then

                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                                      "	.y(function(d) { return y1(d.roc); });" & vbNewLine & vbNewLine & _
                                                                       "     var valueline11 = d3.line()" & vbNewLine & _
                                                                       "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                                        "	.y(function(d) { return y1(d.zero); });"

            ElseIf Form13.indicator1 = 13 Then

                overindicatoryaxis = "var valueline1 = d3.line()" & vbNewLine & _
                                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                        "	.y(function(d) { return y1(d.cmf); });"
            End If

            ' indicator2 fills the upper indicator pane on y0, with lines valueline0 and
            ' valueline01. It is evaluated after indicator1, so when both pick the same kind the
            ' routing variable ends as "0" and that plot moves to y0. Both line scripts are still
            ' declared.
            If Form13.indicator2 = 1 Then

                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                             "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                             "	.y(function(d) { return y0(d.franklin); });" & vbNewLine & vbNewLine & _
                                            "     var valueline01 = d3.line()" & vbNewLine & _
                                            "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                              "	.y(function(d) { return y0(d.zero); });"

            ElseIf Form13.indicator2 = 2 Then

                ' Routes the rsi plot to the upper pane, y0.
                rsidomain = "0"
                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                    "	.y(function(d) { return y0(d.rsi); });"
            ElseIf Form13.indicator2 = 3 Then

                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                              "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                            "	.y(function(d) { return y0(d.fast); });" & vbNewLine & vbNewLine & _
                                        "     var valueline01 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                    "	.y(function(d) { return y0(d.slow); });"
            ElseIf Form13.indicator2 = 7 Then

                ' Routes the macd plot to y0.
                higherdomain2 = "0"
                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                    "	.y(function(d) { return y0(d.macd); });" & vbNewLine & vbNewLine & _
                                                  "     var valueline01 = d3.line()" & vbNewLine & _
                                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                  "	.y(function(d) { return y0(d.signal); });"


            ElseIf Form13.indicator2 = 4 Then


                If Form13.customindicator = 0 Or Form13.customindicator = 1 Then

                    macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                    "	.y(function(d) { return y0(d.custom1); });"

                ElseIf Form13.customindicator = 2 Then

                    macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                        "	.y(function(d) { return y0(d.custom1); });  	" & vbNewLine & vbNewLine & _
                                        "     var valueline01 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                        "	.y(function(d) { return y0(d.custom2); });"
                End If

                ' Routes the williams plot to y0, whatever the customindicator value.
                indicator1height = "0"

            ElseIf Form13.indicator2 = 5 Then

                ' Value 5 only routes the adx plot to y0.
                higherdomain = "0"

            ElseIf Form13.indicator2 = 8 Then

                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                        "	.y(function(d) { return y0(d.aroon); });" & vbNewLine & vbNewLine & _
                                         "     var valueline01 = d3.line()" & vbNewLine & _
                                         "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                          "	.y(function(d) { return y0(d.zero); });"

            ElseIf Form13.indicator2 = 9 Then
                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                          "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                          "	.y(function(d) { return y0(d.mfi); });"

            ElseIf Form13.indicator2 = 10 Then

                ' Value 10 only routes the atr plot to y0.
                higherdomain1 = "0"

            ElseIf Form13.indicator2 = 12 Then

                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                        "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                        "	.y(function(d) { return y0(d.roc); });" & vbNewLine & vbNewLine & _
                                         "     var valueline01 = d3.line()" & vbNewLine & _
                                         "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                          "	.y(function(d) { return y0(d.zero); });"

            ElseIf Form13.indicator2 = 13 Then
                macdbbindicator2yaxis = "var valueline0 = d3.line()" & vbNewLine & _
                                                "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                                "	.y(function(d) { return y0(d.cmf); });"

            End If

            '########################################
            '## Draw movingaverage line one for Ema #
            '########################################

            If Form13.emacount = 1 Then

                ' The moving-average script follows the same EMA-then-SMA rule as the other
                ' layouts.
                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y(d.ema1); });"

            ElseIf Form13.emacount = 2 Then

                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                  "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                  "	.y(function(d) { return y(d.ema1); });  " & vbNewLine & vbNewLine & _
                               "    var	valueline4 = d3.line()" & vbNewLine & _
                               "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                               "	.y(function(d) { return y(d.ema2); });"

            End If

            '########################################
            '## Draw movingaverage line one for Sma #
            '########################################

            If Form13.smacount = 1 Then

                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                      "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                      "	.y(function(d) { return y(d.sma1); });"

            ElseIf Form13.smacount = 2 Then

                movingaverageline = "var valueline3 = d3.line()" & vbNewLine & _
                                   "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                                   "	.y(function(d) { return y(d.sma1); });  " & vbNewLine & vbNewLine & _
                             "    var	valueline4 = d3.line()" & vbNewLine & _
                             "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                             "	.y(function(d) { return y(d.sma2); });"
            End If

            ' Absolute pixel heights for four stacked bands: price Round(wh * p / 100), then two
            ' indicator bands of Round(wh * 0.2) each, then a navigator band of Round(wh * 0.1).
            ' With windowsheight 700 and p = 45 this gives 315, 455, 595 and 665; with 600 and p =
            ' 44 it gives 264, 384, 504 and 564. Each lower scale starts 25 px below the band
            ' above it, and the x-axis group and the brush start at height1. indicator2's lines
            ' are inserted before indicator1's.
            canvassetting = "" & vbNewLine & _
                    "    var margin = {top: 20, right: 40, bottom: 20, left: 55}," & vbNewLine & _
                    "        margin1 = {top: 220, right: 40, bottom: 20, left: 1},    " & vbNewLine & _
                    "        margin2 = {top: 420, right: 40, bottom: 20, left: 1}," & vbNewLine & _
                    "        width = " & winwid & " - margin.left - margin.right; " & vbNewLine & vbNewLine & _
                    "        height = " & Math.Round(windowsheight * (highindicatorrefine / 100)) & "," & vbNewLine & _
                    "        height0 = " & Math.Round(windowsheight * (highindicatorrefine / 100)) + Math.Round(windowsheight * 0.2) & ",        " & vbNewLine & _
                    "        height1 = " & Math.Round(windowsheight * (highindicatorrefine / 100)) + Math.Round(windowsheight * 0.2) + Math.Round(windowsheight * 0.2) & ", " & vbNewLine & _
                    "        height2 = " & Math.Round(windowsheight * (highindicatorrefine / 100)) + Math.Round(windowsheight * 0.2) + Math.Round(windowsheight * 0.2) + Math.Round(windowsheight * 0.1) & ";" & vbNewLine & vbNewLine & _
                    "    var parseDate = d3.timeParse('" & datefrom & "');" & vbNewLine & vbNewLine & _
                    "    var options = { year: 'numeric', month: 'short', day: '2-digit' };" & vbNewLine & vbNewLine & _
                    "    var x = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
                    "    var x2 = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
                    "    var y = d3.scaleLinear().range([height, 0]);" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var y0 = d3.scaleLinear().range([height0, height+25]);    " & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var y1 = d3.scaleLinear().range([height1, height0+25]);" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var y2 = d3.scaleLinear().range([height2, height1+25]);" & vbNewLine & vbNewLine & _
                    "    var dx = d3.scaleLinear().range([0, width]);" & vbNewLine & vbNewLine & _
                    "    var percent = y.copy();" & vbNewLine & vbNewLine & _
                    "    var candlestick = techan.plot.candlestick().xScale(x).yScale(y);   " & vbNewLine & vbNewLine & _
                    "    var close = techan.plot.close().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                    "    var ohlc = techan.plot.ohlc().xScale(x).yScale(y);       " & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var yVolume = d3.scaleLinear().range([y(0), y(0.2)]);" & vbNewLine & vbNewLine & _
                    "    var williams = techan.plot.williams().xScale(x).yScale(y" & indicator1height & ");" & vbNewLine & vbNewLine & _
                    "    var adx = techan.plot.adx().xScale(x).yScale(y" & higherdomain & ");" & vbNewLine & vbNewLine & _
                    "    var rsi = techan.plot.rsi().xScale(x).yScale(y" & rsidomain & ");" & vbNewLine & vbNewLine & _
                    "    var macd = techan.plot.macd().xScale(x).yScale(y" & higherdomain2 & ");" & vbNewLine & vbNewLine & _
                    "    var ichimoku = techan.plot.ichimoku().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                    "    var bollinger = techan.plot.bollinger().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                    "    var atr = techan.plot.atr().xScale(x).yScale(y" & higherdomain1 & ");" & vbNewLine & vbNewLine & _
                    "    var atrtrailingstop = techan.plot.atrtrailingstop().xScale(x).yScale(y);" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var volume = techan.plot.volume().accessor(candlestick.accessor()).xScale(x).yScale(yVolume);    " & vbNewLine & vbNewLine & _
                    "    var heikinashi = techan.plot.heikinashi().xScale(x).yScale(y);" & vbNewLine & vbNewLine & _
                    "    var heikinashiIndicator = techan.indicator.heikinashi();" & vbNewLine & _
                    "                 " & vbNewLine & _
                    "    var volumeAxis = d3.axisRight(yVolume).ticks(3).tickFormat(d3.format(',.3s'));   " & vbNewLine & _
                    "            " & vbNewLine & _
                    "    var volumeAnnotation = techan.plot.axisannotation().axis(volumeAxis).orient('right').width(35);      " & vbNewLine & vbNewLine & _
                    "    var xAxis = d3.axisBottom(x)" & secondtickgap & ";" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var xAxis2 = d3.axisBottom(x2)" & firsttickgap & ";" & vbNewLine & vbNewLine & _
                    "    var xTopAxis = d3.axisTop(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
                    "    var yAxis = d3.axisLeft(y);" & vbNewLine & vbNewLine & _
                    "    var yAxis0 = d3.axisLeft(y0).ticks(5);    " & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var yAxis1 = d3.axisLeft(y1).ticks(5); " & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var yAxis2 = d3.axisLeft(y2).ticks(2);" & vbNewLine & vbNewLine & _
                    "    var yRightAxis = d3.axisRight(y);" & vbNewLine & vbNewLine & _
                    "    var y0RightAxis = d3.axisRight(y0).ticks(5); " & vbNewLine & vbNewLine & _
                    "    var y1RightAxis = d3.axisRight(y1).ticks(5);" & vbNewLine & vbNewLine & _
                    "    var y2RightAxis = d3.axisRight(y2).ticks(2);" & vbNewLine & vbNewLine & _
                    "    var percentAxis = d3.axisRight(percent);" & vbNewLine & vbNewLine & _
                    "    var daysAxis = d3.axisBottom(dx);" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var	valueline = d3.line()" & vbNewLine & _
                    "	.x(function(d) { return x2(d.date); })" & vbNewLine & _
                    "	.y(function(d) { return y2(d.close); });" & vbNewLine & _
                    "    " & vbNewLine & _
                    "   var nextsignalline = d3.line()" & vbNewLine & _
                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                    "	.y(function(d) { return y(d.next); });   " & vbNewLine & _
                    "    " & vbNewLine & _
                    "   var stoplossline = d3.line()" & vbNewLine & _
                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                    "	.y(function(d) { return y(d.stpl); });  " & vbNewLine & vbNewLine & _
                    "   var targetline = d3.line()" & vbNewLine & _
                    "	.x(function(d) { return x(d.date); })" & vbNewLine & _
                    "	.y(function(d) { return y(d.tgt); });        	" & vbNewLine & vbNewLine & _
                    "   " & movingaverageline & vbNewLine & vbNewLine & _
                    "   " & macdbbindicator2yaxis & vbNewLine & _
                    "    " & vbNewLine & _
                    "   " & overindicatoryaxis & vbNewLine & vbNewLine & _
                    "    var ohlcAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left').format(d3.format(',.2f')).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                    "    var textAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left');       " & vbNewLine & vbNewLine & _
                    "    var ohlcRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                    "    var SUPERRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                    "    var timeAnnotation = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height]);" & vbNewLine & vbNewLine & _
                    "    var timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('" & datetop & "')).width(" & heightmargin2 & ");" & vbNewLine & vbNewLine & _
                    "    var daysAnnotation = techan.plot.axisannotation().axis(daysAxis).orient('top').translate([0, height]);" & vbNewLine & vbNewLine & _
                    "    var percentAnnotation = techan.plot.axisannotation().axis(percentAxis).orient('right').format(d3.format('+.2%')).translate([width, 15]);   " & vbNewLine & vbNewLine & _
                    "    var supstance = techan.plot.supstance().xScale(x).yScale(y).on('mouseenter', dragenter).on('drag', drag);" & vbNewLine & vbNewLine & _
                    "    var trendline = techan.plot.trendline().xScale(x).yScale(y).on('mouseenter', trendenter).on('drag', dragText); " & vbNewLine & vbNewLine & _
                    "    var tradearrow = techan.plot.tradearrow().xScale(x).yScale(y).orient(function(d) { if (d.type == 'buy') {return 'up'} else if (d.type == 'sell') {return 'down'} else if (d.type == 'hold') {return 'up'}}).on('mouseenter', arrowenter).on('mouseout', out);  " & vbNewLine & vbNewLine & _
                    "    var crosshair = " & crosshair & "     " & vbNewLine & vbNewLine & _
                    "    var ohlcAnnotation0 = techan.plot.axisannotation().axis(yAxis0).orient('left').format(d3.format(',.2f'));" & vbNewLine & _
                    " " & vbNewLine & _
                    "    var ohlcRightAnnotation0 = techan.plot.axisannotation().axis(y0RightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]);" & vbNewLine & vbNewLine & _
                    "    var timeAnnotation0 = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height0]);" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var ohlcAnnotation1 = techan.plot.axisannotation().axis(yAxis1).orient('left').format(d3.format(',.2f'));" & vbNewLine & _
                    " " & vbNewLine & _
                    "    var ohlcRightAnnotation1 = techan.plot.axisannotation().axis(y1RightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]);" & vbNewLine & vbNewLine & _
                    "    var timeAnnotation1 = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height1]);" & vbNewLine & vbNewLine & _
                    "    var crosshair0 = techan.plot.crosshair().xScale(x).yScale(y0).xAnnotation([timeAnnotation0]).yAnnotation([ohlcAnnotation0, ohlcRightAnnotation0]).on('enter', enter).on('out', out).on('move', move);" & vbNewLine & vbNewLine & _
                    "    var crosshair1 = techan.plot.crosshair().xScale(x).yScale(y1).xAnnotation([timeAnnotation1]).yAnnotation([ohlcAnnotation1, ohlcRightAnnotation1]).on('enter', enter).on('out', out).on('move', move);" & vbNewLine & vbNewLine & _
                    "    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height2 + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
                    "   " & legendsetting & vbNewLine & vbNewLine & _
                    "    var canvas = svg.append('g').attr('width', width + margin.left + margin.right).attr('height', height2 + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + width/2 + ',' + height/2 + ')'); " & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var radius = Math.min(width, height) / 15;" & vbNewLine & _
                    "    var tau = 3 * Math.PI;      " & vbNewLine & _
                    "    var arc = d3.arc().innerRadius(radius*0.7).outerRadius(radius*0.9).startAngle(0);" & vbNewLine & vbNewLine & _
                    "    var coordsText = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', 15);" & vbNewLine & vbNewLine & _
                    "    var coordsText0 = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', height+35);" & vbNewLine & vbNewLine & _
                    "    var coordsText1 = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', height0+35);" & vbNewLine & _
                    "    " & vbNewLine & _
                    "    var brush = d3.brushX().extent([[0, height1], [width, height2-20]]).on('end', brushed);  " & vbNewLine & _
                    "   " & vbNewLine & _
                    "    var context = svg.append('g').attr('class', 'context').attr('transform', 'translate(' + margin2.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
                    "    context.append('g').attr('class', 'pane');                  " & vbNewLine & _
                    "            " & vbNewLine & _
                    "    var focus = svg.append('g').attr('class', 'focus');" & vbNewLine & vbNewLine & _
                    "    focus.append('clipPath').attr('id', 'clip').append('rect').attr('x', 0).attr('y', y(1)).attr('width', width).attr('height', y(0) - y(1));" & vbNewLine & vbNewLine & _
                    "    focus.append('clipPath').attr('id', 'clip0').append('rect').attr('x', 0).attr('y', y0(1)).attr('width', width).attr('height', y(0) - y(1));   " & vbNewLine & _
                    "            " & vbNewLine & _
                    "    focus.append('clipPath').attr('id', 'clip1').append('rect').attr('x', 0).attr('y', y1(1)).attr('width', width).attr('height', y(0) - y(1));   " & vbNewLine & vbNewLine & _
                    "    focus.append('clipPath').attr('id', 'substanceclip').append('rect').attr('x', -margin.left).attr('y', y(1)).attr('width', width + margin.left + margin.left).attr('height', y(0) - y(1));      " & vbNewLine & vbNewLine & _
                    "    focus.append('g').attr('class', 'volume').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
                    "    focus.append('g').attr('class', 'candlestick').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
                    "    focus.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height1 + ')');" & vbNewLine

            ' crosshair0 and crosshair1 reuse the main crosshair's enter, out and move handlers.
            ' Each has its own price labels and a time label placed at height0 or height1. The
            ' coordinate texts sit 35 px below the top of each indicator pane.
            Return canvassetting

        ElseIf mycode = "candlecode" Then
            ' Single-pane candlestick chart with margins of 20, 50, 30 and 50. With windowsheight
            ' 600 and winwid 1000, height = 550 and width = 900. There is no indicator pane,
            ' navigator or brush, and the crosshair is fixed, so Form13.percent and drawcurve have
            ' no effect. Both time labels use datetto and the heightmargin width.
            candlecode = "   var margin = {top: 20, right: 50, bottom: 30, left: 50}," & vbNewLine & _
                        "            width = " & winwid & " - margin.left - margin.right," & vbNewLine & _
                        "            height = " & windowsheight & " - margin.top - margin.bottom;" & vbNewLine & vbNewLine & _
                        "    var parseDate = d3.timeParse('" & datefrom & "');" & vbNewLine & vbNewLine & _
                        "    var x = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
                        "    var y = d3.scaleLinear().range([height, 0]);" & vbNewLine & vbNewLine & _
                        "    var candlestick = techan.plot.candlestick().xScale(x).yScale(y);      " & vbNewLine & _
                        "    " & vbNewLine & _
                        "    var yVolume = d3.scaleLinear().range([y(0), y(0.2)]);" & vbNewLine & _
                        "    " & vbNewLine & _
                        "    var volume = techan.plot.volume().accessor(candlestick.accessor()).xScale(x).yScale(yVolume);" & vbNewLine & _
                        "                 " & vbNewLine & _
                        "    var volumeAxis = d3.axisRight(yVolume).ticks(3).tickFormat(d3.format(',.3s'));" & vbNewLine & _
                        "            " & vbNewLine & _
                        "    var volumeAnnotation = techan.plot.axisannotation().axis(volumeAxis).orient('right').width(35);      " & vbNewLine & vbNewLine & _
                        "    var xAxis = d3.axisBottom(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
                        "    var xTopAxis = d3.axisTop(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
                        "    var yAxis = d3.axisLeft(y);" & vbNewLine & vbNewLine & _
                        "    var yRightAxis = d3.axisRight(y);" & vbNewLine & vbNewLine & _
                        "    var ohlcAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left').format(d3.format(',.2f'));" & vbNewLine & vbNewLine & _
                        "    var textAnnotation = techan.plot.axisannotation().axis(yAxis).orient('left');       " & vbNewLine & vbNewLine & _
                        "    var ohlcRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]);" & vbNewLine & vbNewLine & _
                        "    var SUPERRightAnnotation = techan.plot.axisannotation().axis(yRightAxis).orient('right').format(d3.format(',.2f')).translate([width, 0]);" & vbNewLine & vbNewLine & _
                        "    var timeAnnotation = techan.plot.axisannotation().axis(xAxis).orient('bottom').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ").translate([0, height]);" & vbNewLine & vbNewLine & _
                        "    var timeTopAnnotation = techan.plot.axisannotation().axis(xTopAxis).orient('top').format(d3.timeFormat('" & datetto & "')).width(" & heightmargin & ");" & vbNewLine & vbNewLine & _
                        "    var crosshair = techan.plot.crosshair().xScale(x).yScale(y).xAnnotation([timeAnnotation, timeTopAnnotation]).yAnnotation([ohlcAnnotation, ohlcRightAnnotation, volumeAnnotation]).on('enter', enter).on('out', out).on('move', move);" & vbNewLine & vbNewLine & _
                        "    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
                        "    var coordsText = svg.append('text').style('text-anchor', 'end').attr('class', 'coords').attr('x', width - 5).attr('y', 15);" & vbNewLine


            ' The returned text creates the svg and the coordinate text but appends no plot
            ' groups; drawing into them is left to the script it is joined with.
            Return candlecode

        ElseIf mycode = "zoomcode" Then

            ' Zoomable chart: same single-pane sizing as candlecode but with a right margin of 20,
            ' so width = winwid - 70. A d3.zoom behaviour is attached to the pane rectangle, so
            ' wheel and drag gestures there call zoomed, and zoomableInit is declared without a
            ' value. The candlestick group is clipped to the pane, and Form13.plotsymbol is
            ' written between single quotes as label text at (5, 15).
            zoomcode = "" & vbNewLine & _
                       "    var margin = {top: 20, right: 20, bottom: 30, left: 50}," & vbNewLine & _
                       "            width = " & winwid & " - margin.left - margin.right," & vbNewLine & _
                       "            height = " & windowsheight & " - margin.top - margin.bottom;" & vbNewLine & vbNewLine & _
                       "    var parseDate = d3.timeParse('" & datefrom & "');" & vbNewLine & vbNewLine & _
                       "    var x = techan.scale.financetime().range([0, width]);" & vbNewLine & vbNewLine & _
                       "    var y = d3.scaleLinear().range([height, 0]);" & vbNewLine & vbNewLine & _
                       "    var zoom = d3.zoom().on('zoom', zoomed);" & vbNewLine & vbNewLine & _
                       "    var zoomableInit;" & vbNewLine & vbNewLine & _
                       "    var candlestick = techan.plot.candlestick().xScale(x).yScale(y);" & vbNewLine & _
                       "    " & vbNewLine & _
                       "    var yVolume = d3.scaleLinear().range([y(0), y(0.2)]);" & vbNewLine & _
                       "    " & vbNewLine & _
                       "    var volume = techan.plot.volume().accessor(candlestick.accessor()).xScale(x).yScale(yVolume);" & vbNewLine & _
                       "                 " & vbNewLine & _
                       "    var volumeAxis = d3.axisRight(yVolume).ticks(3).tickFormat(d3.format(',.3s'));" & vbNewLine & _
                       "            " & vbNewLine & _
                       "    var volumeAnnotation = techan.plot.axisannotation().axis(volumeAxis).orient('right').width(35);      " & vbNewLine & vbNewLine & _
                       "    var xAxis = d3.axisBottom(x)" & secondtickgap & ";" & vbNewLine & _
                       "    " & vbNewLine & _
                       "    var xTopAxis = d3.axisTop(x)" & secondtickgap & ";" & vbNewLine & vbNewLine & _
                       "    var yAxis = d3.axisLeft(y);" & vbNewLine & _
                       "    " & vbNewLine & _
                       "    var yRightAxis = d3.axisRight(y);" & vbNewLine & vbNewLine & _
                       "    var svg = d3.select('body').append('svg').attr('width', width + margin.left + margin.right).attr('height', height + margin.top + margin.bottom).append('g').attr('transform', 'translate(' + margin.left + ',' + margin.top + ')');" & vbNewLine & vbNewLine & _
                       "    svg.append('clipPath').attr('id', 'clip').append('rect').attr('x', 0).attr('y', y(1)).attr('width', width).attr('height', y(0) - y(1));" & vbNewLine & vbNewLine & _
                       "    svg.append('g').attr('class', 'candlestick').attr('clip-path', 'url(#clip)');" & vbNewLine & vbNewLine & _
                       "    svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height + ')');" & vbNewLine & vbNewLine & _
                       "    svg.append('g').attr('class', 'y axis');            " & vbNewLine & vbNewLine & _
                       "    svg.append('text').attr('x', 5).attr('y', 15).text('" & Form13.plotsymbol & "');   " & vbNewLine & vbNewLine & _
                       "    svg.append('rect').attr('class', 'pane').attr('width', width).attr('height', height).call(zoom);" & vbNewLine & vbNewLine

            Return zoomcode
        End If


    End Function
End Module
