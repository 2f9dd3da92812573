''' <summary>
''' Generates JavaScript source text for a d3/techan price chart from settings held on the shared
''' Form13 state, plus a few values on ichart. callfn first builds optional fragments: price series,
''' percent scale, support/resistance or stop-loss lines, trendline, freehand drawing, trade arrows,
''' crosshair and intraday day markers. It then splices them into one of several fixed templates
''' chosen by its key argument. The scripts call back into the host through window.external to
''' report brush extents, trendline coordinates and level drags. They also expect page-level objects
''' such as svg, x, x2, y, data, focus and the annotation groups to exist already.
''' </summary>
Module functions
    ''' <summary>
    ''' Holds the text of a JavaScript array literal of trendline objects. When Form13.chartrefresh
    ''' is True it is pasted verbatim after "var trendlineData = ", so it must be valid script on
    ''' its own or the generated draw function will not parse.
    ''' </summary>
    Public dragtrendlinedata As String
	''' <summary>
	''' Cleared whenever callfn runs with percentline set to 1. It is refilled only when suplevel is
	''' positive, with the support and resistance levels sorted so the smaller sits at index 0.
	''' Otherwise it keeps whatever the last such call left.
	''' </summary>
	Public newsupstance As New ArrayList
	
    ''' <summary>
    ''' Declares no return type, so it returns Object. The result is a String for "candlecode",
    ''' "zoomcode", "scrollcandlecode", "oneindicatorcode" and "twoindicatorcode", and Nothing for
    ''' any other key. All shared fragments are computed before the key is tested. Form13 values are
    ''' copied into the text at call time, so the script must be regenerated whenever those values
    ''' change.
    ''' </summary>
    Function callfn(ByVal mycode As String)

            ' Every fragment starts as an empty string so a disabled feature contributes nothing
            ' to the template. Later blocks can overwrite text written by earlier ones; supst, for
            ' example, is assigned in several places and the last assignment wins.
            Dim chart As String = ""
            Dim trendline As String = ""
            Dim supst As String = ""
            Dim sline As String = ""
            Dim timeFormat As String = ""
            ' Receives the freehand drag-start handler when drawcurve is 1; it is spliced as a
            ' top-level function into the larger templates.
            Dim coordtrendline As String = ""
            Dim tradearrow As String = ""
            Dim arrowenter As String = ""
            ' Set in several branches below; the checks after the marker branches decide its final
            ' value.
            Dim crosshair As String = ""
            ' Script placed inside brushEnds to draw day markers; it stays empty for daily data.
            Dim brushret As String = ""

            ' Only the exact text "Daily" selects daily formatting; any other value of pdata is
            ' handled as intraday.
            If (Form13.pdata = "Daily") Then

                ' Daily labels show the day, the abbreviated month and the four-digit year, with
                ' no time part.
                timeFormat = "timeFormat = d3.timeFormat('%d-%b-%Y');"
                brushret = ""

            Else

                ' Step between vertical day markers, counted in records. Example: timeinterval 10
                ' gives (70 - 10) / 3 = 20, so every 20th visible record gets a marker. Example:
                ' timeinterval 5 gives 21.67, which Math.Round turns into 22. Math.Round uses
                ' banker's rounding, so an exact .5 goes to the even neighbour.
                Dim bevery As Double = Math.Round((70 - ichart.timeinterval) / 3)
                timeFormat = "timeFormat = d3.timeFormat('%d-%b-%Y %I:%M.%S');"
                ' Runs inside brushEnds, where start and end are the smallest and largest visible
                ' ids. It first removes all earlier markers so repeated draws do not stack lines.
                ' Then, for every bevery-th record, it draws a clipped full-height line at 06:00
                ' on that record's calendar day, read from the x2 domain.
                brushret = "
	   	svg.selectAll('line#verticalline').remove();
		for (var i = start; i < end; i = i + " & bevery & ") {
		var mDate = new Date(x2.domain()[i]);
		var myr = mDate.getFullYear();
		var mmn = mDate.getMonth();
		var mdt = mDate.getDate();

		svg.append('line')
		.attr('x1', x(new Date(myr, mmn, mdt,06,00,00))) 
		.attr('y1', 0)
		.attr('x2', x(new Date(myr, mmn, mdt,06,00,00))) 
		.attr('y2', height - margin.top)
		.attr('clip-path', 'url(#clip)')
		.attr('id','verticalline')
		.attr('class', 'verticalline');  		
		}
"

            End If

            ' At most one price series is emitted. A charttype other than these four leaves chart
            ' empty, so draw redraws no price series.
            If Form13.charttype = "Candle" Then
                ' Reuses the local candlestickSelection that draw declares on its first line, so
                ' this fragment only works inside draw.
                chart = "candlestickSelection.call(candlestick);"
            ElseIf Form13.charttype = "Line" Then
                ' Line and OHLC series bind the full data array and clip to #clip, so bars outside
                ' the focus area are hidden rather than removed.
                chart = "svg.selectAll('g.close').datum(data).attr('clip-path', 'url(#clip)').call(close);"
            ElseIf Form13.charttype = "Ohlc" Then
                chart = "svg.selectAll('g.ohlc').datum(data).attr('clip-path', 'url(#clip)').call(ohlc);"
            ElseIf Form13.charttype = "Heikin" Then
                ' Heikin-Ashi values are recomputed from the raw data on every draw, not cached.
                chart = "var heikinashiData = heikinashiIndicator(data);
        svg.selectAll('g.heikinashi').datum(heikinashiData).attr('clip-path', 'url(#clip)').call(heikinashi);"
            End If

            ' This fragment drives the percent scale. days is the id span of the visible records,
            ' and dx gets that span reversed. reference is the id just past the last visible one,
            ' and the percent domain is measured from that record's candle. Example: visible ids
            ' 100 to 149 give days 49, a dx domain of [50, 0] and reference 150. A reference of 1,
            ' meaning the last visible id is 0, is mapped back to 0.
            If Form13.percent = 1 Then
                trendline = "var days = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; }) - d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        dx.domain([days+1, 0]);
         var reference = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; }) + 1;
         if (reference == 1) {reference = 0;}
         percent.domain(techan.scale.plot.percent(y, candlestick.accessor()(data[reference])).domain());"
            ElseIf Form13.percent = 0 Then
                trendline = ""
            End If

            ' Support/resistance levels. A positive suplevel fixes both lines at suplevel and
            ' reslevel; zero lets the script derive them from the visible range. A negative
            ' suplevel matches neither branch and leaves supst empty.
            If Form13.percentline = 1 Then
                ' Clearing first keeps only the current pair in the list.
                newsupstance.Clear()
                If Form13.suplevel > 0 Then
                    ' Boxed as Object so both values fit in the ArrayList and can be concatenated
                    ' into the script text below.
                    Dim g As Object = Form13.suplevel
                    Dim h As Object = Form13.reslevel
                    newsupstance.Add(g)
                    newsupstance.Add(h)
                    ' Sorting puts the smaller level first whichever of suplevel and reslevel is
                    ' larger. The generated script still uses g and h in their original order.
                    newsupstance.Sort()
                    supst = "var supstanceData = [{ value: " & g & " },{ value: " & h & " }];  
         svg.selectAll('g.supstances').datum(supstanceData).call(supstance).call(supstance.drag);"
                ElseIf Form13.suplevel = 0 Then
                    ' Default levels sit one fifth of the visible high-low range inside each end.
                    ' Example: low 100 and high 150 give gap 10, so the lines sit at 110 and 140.
                    ' While sendsuplevel returns 0, the script uses these defaults and reports
                    ' them to the host through highlow, srdragenter and supres. Once the page has
                    ' stored a level via getsuplevel, the stored support and resistance values are
                    ' used instead.
                    supst = "var low = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; });
        var high = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; });
        var gap = (high - low)/5;
        var flow = low + gap;
        var fhigh = high - gap;
        var vsupl = sendsuplevel();
        var sData;
        if (vsupl == 0) {sData = [{ value: flow },{ value: fhigh }];
	    window.external.highlow(flow + ',' + fhigh);
        window.external.srdragenter(flow);
        window.external.supres(flow);}
        else {sData = [{ value: sendsuplevel() },{ value: sendreslevel() }];}  
        svg.selectAll('g.supstances').datum(sData).call(supstance).call(supstance.drag);"
                End If
            End If

            ' Runs after the percentline block, so when both flags are 1 the stop-loss and target
            ' lines replace the support/resistance lines in supst.
            If Form13.stplossline = 1 Then

                ' h and i, the stop_loss and tarlevel values, are the two levels written into the
                ' active script line.
                Dim g As Object = Form13.nextsignal
                Dim h As Object = Form13.stop_loss
                Dim i As Object = Form13.tarlevel
                ' This text is spliced into brushEnds, so start, end and max are that function's
                ' visible id range and last usable id. When the view reaches max, both lines start
                ' at the date one 25th of the visible span before the end. Example: start 0 and
                ' end 200 give Math.round(200/25) = 8, so the start date is x2.domain()[192]. When
                ' the view is scrolled back, both values become -1000, which falls below the y
                ' domain whenever prices are positive.
                supst = "if (end == max) {
        var mDate = new Date(x2.domain()[end - Math.round((end-start)/25)]);
		var myr = mDate.getFullYear();0
		var mmn = mDate.getMonth();
		var mdt = mDate.getDate();
		var mhr = mDate.getHours();
		var mmin = mDate.getMinutes();
		var msec = mDate.getSeconds();
        //var supstanceData = [{start: new Date(myr, mmn, mdt, mhr, mmin, msec), value: " & g & " },{start: new Date(myr, mmn, mdt, mhr, mmin, msec), value: " & h & " },{start: new Date(myr, mmn, mdt, mhr, mmin, msec), value: " & i & " }];  
        var supstanceData = [{start: new Date(myr, mmn, mdt, mhr, mmin, msec), value: " & h & " },{start: new Date(myr, mmn, mdt, mhr, mmin, msec), value: " & i & " }];  
        svg.selectAll('g.supstances').datum(supstanceData).call(supstance).call(supstance.drag);  
		}
		else {
        var supstanceData = [{value: -1000 },{value: -1000 }];  
        svg.selectAll('g.supstances').datum(supstanceData).call(supstance).call(supstance.drag);  
		}"
            End If

            ' Trendline overlay. Without a refresh the script computes a default line; with a
            ' refresh it redraws the line held in dragtrendlinedata.
            If Form13.trendline = 1 Then

                If Form13.chartrefresh = False Then
                    ' The default line joins the records a quarter of the visible id span in from
                    ' each end. Example: first 100 and last 180 give len 20, so it joins
                    ' srdata(120) and srdata(160). Appending 'e+0' turns the quotient into a
                    ' string, which Math.round converts back to a number. Each Instant string must
                    ' split on '-' into year, month, day, hour, minute, second and value, in that
                    ' order. The month is reduced by one because JavaScript months count from 0.
                    sline = "var first = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var last = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var len = Math.round((last - first)/4 + 'e+0');
        var resp1 = srdata(first+len).split('-');
        var resp2 = srdata(last-len).split('-');
        var trendlineData = [{start: { date: new Date(resp1[0], resp1[1]-1, resp1[2], resp1[3], resp1[4], resp1[5]), value: resp1[6] }, end: { date: new Date(resp2[0], resp2[1]-1, resp2[2], resp2[3], resp2[4], resp2[5]), value: resp2[6] }}];
        svg.selectAll('g.trendlines').datum(trendlineData).call(trendline).call(trendline.drag);"
                Else
                    ' Pastes dragtrendlinedata as script, so the drawn line is whatever array
                    ' literal that field holds when this call runs.
                    sline = "var trendlineData = " & dragtrendlinedata & "
        svg.selectAll('g.trendlines').datum(trendlineData).call(trendline).call(trendline.drag);"
                End If
            End If

            ' Freehand drawing: dragstarted appends a new path bound to the drag subject array and
            ' extends it as the pointer moves. A new vertex is added only after the pointer
            ' travels more than 10 pixels (squared distance over 100); smaller moves just shift
            ' the last vertex. Example: a move of (6, 8) has squared distance exactly 100, so the
            ' last point is replaced. The page must define line as the path generator.
            If Form13.drawcurve = 1 Then
                coordtrendline = " function dragstarted() {
  var d = d3.event.subject,
      active = svg.append('path').datum(d),
      x0 = d3.event.x,
      y0 = d3.event.y;

  d3.event.on('drag', function() {
    var x1 = d3.event.x,
        y1 = d3.event.y,
        dx = x1 - x0,
        dy = y1 - y0;

    if (dx * dx + dy * dy > 100) d.push([x0 = x1, y0 = y1]);
    else d[d.length - 1] = [x1, y1];
    active.attr('d', line);
  }); 
}"
            Else
                ' With drawing off, no dragstarted function is emitted at all.
                coordtrendline = ""
            End If

            ' Support/resistance markers take precedence; the buy/sell branch is reached only when
            ' supportresistance is not 1.
            If Form13.supportresistance = 1 Then
                ' Binds the page-level supportdata array to the tradearrow group on every draw.
                tradearrow = "svg.selectAll('g.tradearrow').datum(supportdata).call(tradearrow);"
                ' Hover handler that snaps the pointer to the nearest bar: it bisects data by date
                ' and picks whichever neighbour is closer in time. It then scans supportdata for
                ' entries with exactly that date. Type 'buy' is labelled Support and every other
                ' type Resistance; if several entries match, the last one's text stays. With no
                ' match, the label keeps its previous text.
                arrowenter = "function arrowenter(d) {
      coordsText.style('display', 'inline');
      var x0 = x.invert(d3.mouse(this)[0]);
      var i = bisectDate(data, x0, 1);
      var d0 = data[i - 1];
      var d1 = data[i];
      var d = x0 - d0.date > d1.date - x0 ? d1 : d0;
        for (var i = 0; i < supportdata.length; i++) {
           if ((supportdata[i].date.valueOf() - d.date.valueOf()) == 0) {
             if (supportdata[i].type == 'buy') {
             coordsText.text('Support: ' + supportdata[i].date.toLocaleString() + ', ' + supportdata[i].price);}
             else {
             coordsText.text('Resistance: ' + supportdata[i].date.toLocaleString() + ', ' + supportdata[i].price);}
           }
        }
    }"
                ' The crosshair is added here only alongside freehand drawing or the percent
                ' scale; the checks after this block may still set or clear it.
                If Form13.drawcurve = 1 Or Form13.percent = 1 Then
                    crosshair = "svg.append('g').attr('class', 'crosshair').call(crosshair);"
                End If

            ElseIf Form13.buysell = 1 And ichart.countlist(0) > 90 Then
                Dim actn As String = "Buy"

                If Form13.pdata = "Daily" Then
                    actn = "Buy"
                End If
                ' Binds the page-level tradedata array to the tradearrow group on every draw.
                tradearrow = "svg.selectAll('g.tradearrow').datum(tradedata).call(tradearrow);"
                ' Uses the same nearest-bar snapping as the support handler, but over tradedata
                ' with three labels. 'buy' uses the actn text, 'sell' shows as stop loss / sell,
                ' and 'hold' as hold. Any other type leaves the label unchanged.
                arrowenter = "function arrowenter(d) {
      coordsText.style('display', 'inline');
      var x0 = x.invert(d3.mouse(this)[0]);
      var i = bisectDate(data, x0, 1);
      var d0 = data[i - 1];
      var d1 = data[i];
      var d = x0 - d0.date > d1.date - x0 ? d1 : d0;
        for (var i = 0; i < tradedata.length; i++) {
           if ((tradedata[i].date.valueOf() - d.date.valueOf()) == 0) {
             if (tradedata[i].type == 'buy') {
             coordsText.text('" & actn & ": ' + tradedata[i].date.toLocaleString() + ', ' + tradedata[i].price);}
             else if (tradedata[i].type == 'sell') {
             coordsText.text('Stop loss / Sell: ' + tradedata[i].date.toLocaleString() + ', ' + tradedata[i].price);}
             else if (tradedata[i].type == 'hold') {
             coordsText.text('Hold: ' + tradedata[i].date.toLocaleString() + ', ' + tradedata[i].price);}
           }
        }
    }"
                ' Same crosshair rule as the support branch.
                If Form13.drawcurve = 1 Or Form13.percent = 1 Then
                    crosshair = "svg.append('g').attr('class', 'crosshair').call(crosshair);"
                End If

            Else
                ' With neither marker kind, no arrows are drawn. An empty arrowenter is still
                ' defined because the larger templates always splice a function by that name.
                tradearrow = ""
                arrowenter = "function arrowenter(d) {}"
            End If

            ' When none of these four flags is set, the crosshair is enabled and supst is cleared.
            ' stplossline is not part of this test, so stop-loss lines built above are dropped
            ' too. Example: stplossline 1 with the other four flags 0 leaves supst empty.
            If Form13.percentline = 0 And Form13.trendline = 0 And Form13.supportresistance = 0 And Form13.buysell = 0 Then
                crosshair = "svg.append('g').attr('class', 'crosshair').call(crosshair);"
                supst = ""
            ElseIf Form13.percentline = 1 Or Form13.trendline = 1 Then
                crosshair = ""
            End If

            ' Plain candle template: a tooltip showing OHLC and volume for the hovered time.
            ' String.Equals compares ordinally, so the key must match exactly, including letter
            ' case.
            If String.Equals(mycode, "candlecode") Then
                ' getdata reruns the embedded JSON declaration on each call. It matches records by
                ' comparing the formatted axis text with each record's Date value, so both must
                ' use the same format. A hover with no match returns undefined to the label.
                Return "
    function enter() {
        coordsText.style('display', 'inline');
    }

    function out() {
        coordsText.style('display', 'none');
    }

    function move(coords) {
        coordsText.text(getdata(timeAnnotation.format()(coords.x))
        );
    }
    
   
    function getdata(date) {

            " & Form13.GetJsonString() & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                return (data[i].Date + ' Open: ' + data[i].Open + ', High: ' + data[i].High + ', Low: ' + data[i].Low + ', Close: ' + data[i].Close + ', Vol: ' + data[i].Volume);
              }
            }
          }
"
            End If

            ' Zoom template: rescales both y axes and the candlestick scale from the zoom
            ' transform, then copies the rescaled x domain into the zoomable scale before
            ' redrawing.
            If String.Equals(mycode, "zoomcode") Then
                ' zoomableInit must be the untouched starting scale. Rescaling it rather than the
                ' current scale keeps each zoom step relative to the original view instead of
                ' compounding.
                Return "
    function zoomed() {
        var rescaledY = d3.event.transform.rescaleY(y);
        yAxis.scale(rescaledY);
        yRightAxis.scale(rescaledY);
        candlestick.yScale(rescaledY);
        // Emulates D3 behaviour, required for financetime due to secondary zoomable scale
        x.zoomable().domain(d3.event.transform.rescaleX(zoomableInit).domain());
        draw();
    }

    function draw() {
        svg.select('g.candlestick').call(candlestick);
        svg.select('g.volume.axis').call(volumeAxis);
        // using refresh method is more efficient as it does not perform any data joins
        // Use this if underlying data is not changing
	//svg.select('g.candlestick').call(candlestick.refresh);
        svg.select('g.x.axis').call(xAxis);
        svg.select('g.y.axis').call(yAxis);        
        xtscale.call(xTopAxis);        
        yrscale.call(yRightAxis);
        svg.select('g.volume').call(volume);
    }
"
            End If

            ' Price chart with a brush-driven scroll window and no lower indicator panel.
            If String.Equals(mycode, "scrollcandlecode") Then

                Dim brushretp As String = ""
                Dim brushma As String = ""
                Dim brushendp As Integer

                ' brushendp is an Integer, so 180 / pushend is rounded on assignment. Example:
                ' pushend 7 gives 25.71, stored as 26; pushend 4 gives 45. A pushend of zero or
                ' less keeps the full 180.
                If Form13.pushend > 0 Then
                    brushendp = 180 / Form13.pushend
                Else
                    brushendp = 180
                End If

                ' In this template the overlay choice comes from indicator1, while the one- and
                ' two-panel templates read indicator0. Code 6 selects Ichimoku, 11 the ATR
                ' trailing stop and 16 Bollinger bands.
                If Form13.indicator1 = 6 Then
                    Dim brushstart As Object
                    Dim brushdomain As Object
                    ' The multipliers pad the price axis around the cloud: 8% each way for daily
                    ' data and 0.3% for intraday. Example: visible low 100 and high 120 on daily
                    ' data give a y domain of 92 to 129.6.
                    If Form13.pdata = "Daily" Then
                        brushstart = "0.92"
                        brushdomain = "1.08"
                    Else
                        brushstart = "0.997"
                        brushdomain = "1.003"
                    End If
                    ' Spliced after getDomain in draw, so this y domain replaces the one getDomain
                    ' just set. window.name keeps the previous first-visible reference between
                    ' draws. If the stored value is larger than the current one, intra becomes
                    ' 'next' and the x domain is left alone. Otherwise the x domain is forced to
                    ' the last brushendp records plus kijunSen future slots. Example: 500 records
                    ' and brushendp 45 give [455, 500 + kijunSen].
                    brushretp = "
        var ichimokuData = ichimokuIndicator(data);  
        //x.domain(data.map(ichimokuIndicator.accessor().d));
        //y.domain(techan.scale.plot.ichimoku(ichimokuData.slice(indicatorPreRoll-ichimokuIndicator.kijunSen())).domain());
        y.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; })*" & brushstart & ", d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; })*" & brushdomain & " ]);  
        //var lastslicedate = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.date; });
        //var lastdatadate = data[data.length-2].date;
        //var timeDiff = Math.abs(lastslicedate.getTime() - lastdatadate.getTime());
        //var diffDays = Math.ceil(timeDiff / (1000 * 3600 * 24));
        var intra = '" & Form13.scrolloption & "';
        var reference = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; }) + 1;
        if (window.name > reference) {intra = 'next';}
        window.name = reference;
        if (intra.localeCompare('next') != 0) {
        x.zoomable().clamp(false).domain([data.length-" & brushendp & ", data.length+ichimokuIndicator.kijunSen()]);}  
        svg.selectAll('g.ichimoku').datum(ichimokuData).attr('clip-path', 'url(#clip)').call(ichimoku);
"
                ElseIf Form13.indicator1 = 11 Then
                    ' Draws the ATR trailing stop and stores its last point's up value in the page
                    ' variable supervalue, or the down value when up is null. brushEnds shows
                    ' supervalue as the right-hand annotation when the view reaches the latest
                    ' record.
                    brushretp = "
        var atrtrailingstopData = techan.indicator.atrtrailingstop()(data);
        svg.selectAll('g.atrtrailingstop').datum(atrtrailingstopData).attr('clip-path', 'url(#clip)').call(atrtrailingstop);
		var supervalueup = atrtrailingstopData[atrtrailingstopData.length-1].up;
		var supervaluedown = atrtrailingstopData[atrtrailingstopData.length-1].down;
		supervalue = supervalueup !== null ? supervalueup : supervaluedown;
"
                ElseIf Form13.indicator1 = 16 Then
                    ' Bollinger bands are recomputed from the full data on each draw and clipped
                    ' to the price area.
                    brushretp = "        var bollingerData = techan.indicator.bollinger()(data);
        svg.selectAll('g.bollinger').datum(bollingerData).attr('clip-path', 'url(#clip)').call(bollinger);   
"
                End If

                ' Draws one or two moving-average lines. A count of 1 in either field wins over a
                ' 2 in the other because that test comes first. Counts above 2 draw none.
                If Form13.emacount = 1 Or Form13.smacount = 1 Then
                    brushma = "emaline1.attr('d', valueline3(data)).attr('clip-path', 'url(#clip)');"
                ElseIf Form13.emacount = 2 Or Form13.smacount = 2 Then
                    brushma = "emaline1.attr('d', valueline3(data)).attr('clip-path', 'url(#clip)');	 
         emaline2.attr('d', valueline4(data)).attr('clip-path', 'url(#clip)');"
                End If

                ' Main scroll template. brushed copies the overview scale's domain into the focus
                ' scale and, when a brush selection exists, narrows it to that range before draw.
                ' draw recomputes the price and volume domains, then runs the spliced fragments in
                ' order: percent scale, overlay, moving averages, price series. It then redraws
                ' the signal lines, axes and overlays, and calls brushEnds last. brushEnds reports
                ' the visible id range to the host and updates the edge annotations, using Form13
                ' numbers fixed when this string is built. srdata and getdata rerun the embedded
                ' JSON, which must declare a data array with Instant, Date and OHLC fields.
                Return "
    function roundToTwo(num) {    
        return +(Math.round(num + 'e+2')  + 'e-2');
    }

    function loading() {
    canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}

    function spin(selection, duration) {
        selection.transition()
            .ease(d3.easeLinear)
            .duration(duration)
            .attrTween('transform', function() {
                return d3.interpolateString('rotate(0)', 'rotate(360)');
            });

        setTimeout(function() { spin(selection, duration); }, duration);
    }

    function enter() {
        coordsText.style('display', 'inline');
    }

    function out() {
        coordsText.style('display', 'none');
    }

    function move(coords) {
        coordsText.text(getdata(timeAnnotation.format()(coords.x))
        );
    }
  
    function brushed() {
        var zoomable = x.zoomable(),
            zoomable2 = x2.zoomable();

        zoomable.domain(zoomable2.domain());
        if(d3.event.selection !== null) zoomable.domain(d3.event.selection.map(zoomable.invert));
        draw();
    }
   
    function draw() {
        var candlestickSelection = focus.select('g.candlestick'),
        data = candlestickSelection.datum();
        //y.domain(techan.scale.plot.ohlc(data.slice.apply(data, x.zoomable().domain()), candlestick.accessor()).domain());
        getDomain();
        yVolume.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.volume; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.volume; }) ]);
        " & trendline & "
        " & brushretp & "
        " & brushma & "
        " & chart & "
        nxtline.attr('d', nextsignalline(data.filter(function(d){return d.next != 0}))).attr('clip-path', 'url(#clip)');
        stpline.attr('d', stoplossline(data.filter(function(d){return d.stpl != 0}))).attr('clip-path', 'url(#clip)');
        tgtline.attr('d', targetline(data.filter(function(d){return d.tgt != 0}))).attr('clip-path', 'url(#clip)');
        vscale.call(volumeAxis);
        focus.select('g.volume').call(volume);
        focus.select('g.x.axis').call(xAxis);       
        xtscale.call(xTopAxis);    
        yrscale.call(yRightAxis);
        ylscale.call(yAxis); 
        focus.select('g.y.axis').call(yAxis);        
        " & sline & " 
        " & crosshair & " 
        " & tradearrow & " 
        brushEnds();
    }

    function getDomain() {
        var low = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; });
        var high = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; });	
    	var stpldata = data.slice.apply(data, x.zoomable().domain()).filter(function(d){return d.stpl != 0});
    	var stplhigh = d3.max(stpldata, function (d) { return d.stpl; });
    	var stpllow = d3.min(stpldata, function (d) { return d.stpl; });
    	var targdata = data.slice.apply(data, x.zoomable().domain()).filter(function(d){return d.tgt != 0});
    	var targhigh = d3.max(targdata, function (d) { return d.tgt; });
    	var targlow = d3.min(targdata, function (d) { return d.tgt; });
    	if (isNaN(targhigh)){ targhigh = high;}
    	if (isNaN(stplhigh)){ stplhigh = high;}
    	if (isNaN(targlow)){ targlow = low;}
    	if (isNaN(stpllow)){ stpllow = low;}
    	var domMin = d3.min([low, high, stplhigh, stpllow, targhigh, targlow],function (d) { return d; });
    	var domMax = d3.max([low, high, stplhigh, stpllow, targhigh, targlow],function (d) { return d; });
    	y.domain([domMin,domMax]);
	}

    function brushEnds() {
        var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });

        var max = " & Form13.totalrecords - 2 & "
        var laststart = " & Form13.brushstart & "
        var lastend = " & Form13.brushend & "
        var pushend = " & Form13.pushend & "
        var lastsize = lastend - laststart;
        var size = end - start;
        if (end < max){
        window.external.GetBrushEnd(start + ',' + end);}
        else if (end == max && (lastsize == 0 || pushend < 2)) {
        window.external.GetBrushEnd(start + ',' + end);}

        " & brushret & " 

        if (firstscroll == 0) {    
        firstdate.datum([{value: x.domain()[d3.min(data, function (d) { return d.id; }) + 1]}]).call(timeTopAnnotation);}
        else {
        firstdate.datum([{value: x2.domain()[start + 1]}]).call(timeTopAnnotation);}
        lastdate.datum([{value: x2.domain()[end + 1]}]).call(timeTopAnnotation);
        var ifirst = srdata(start + 1).split('-'); 
        firstclose.datum([{value: ifirst[6]}]).call(ohlcAnnotation);
        var ilast = srdata(end + 1).split('-');
        lastclose.datum([{value: ilast[6]}]).call(ohlcRightAnnotation);
        if (end == max) {superindicatorclose.datum([{value: supervalue}]).call(SUPERRightAnnotation);}
        else if (end < max) {superindicatorclose.datum([{value: -1000}]).call(SUPERRightAnnotation);}

        " & supst & " 
    }
        
   " & coordtrendline & "          

    function drag(d) {
        var srvalue = d.value;
        window.external.supres(srvalue);
    }

   function getsuplevel(d) {
    mysuplevel = d;
   }
    function sendsuplevel() {
   return mysuplevel;
   }  
   function getreslevel(d) {
    myreslevel = d;
   }
   function sendreslevel() {
   return myreslevel;
   }  

   function dragenter(d) {
        window.external.srdragenter(d.value);
    }

    function srdata(d) {
      " & Form13.fulljsondata & "
        return (data[d].Instant);
    }

   function trendenter(d) {
        coordsText.style('display', 'inline');
        dragText(d);
    }

   " & arrowenter & " 

    function dragText(d) {
        " & timeFormat & "
        trendtimeFormat = d3.timeFormat('%d-%b-%Y %H:%M.%S');
        window.external.GetTrendLineData(trendtimeFormat(d.start.date) + ',' + d.start.value + ',' + trendtimeFormat(d.end.date) + ',' + d.end.value);
        coordsText.text(
            'Start: [' + timeFormat(d.start.date) + ', ' + roundToTwo(d.start.value) +
            '] End: [' + timeFormat(d.end.date) + ', ' + roundToTwo(d.end.value) + ']'
        );
    }
   
    function getdata(date) {

            " & Form13.fulljsondata & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                return (date + ' Open: ' + data[i].Open + ', High: ' + data[i].High + ', Low: ' + data[i].Low + ', Close: ' + data[i].Close + ', Vol: ' + data[i].Volume);
              }
            }
          }
"
            End If

            ' Price chart plus one lower panel drawn on y1. The overlay comes from indicator0 and
            ' the lower panel from indicator1. chart1 goes into draw, and getdata2 becomes the
            ' body of the lower tooltip's match branch.
            If String.Equals(mycode, "oneindicatorcode") Then

                Dim srdatadef As String = ""
                Dim brushretp As String = ""
                Dim brushma As String = ""
                Dim brushendp As Integer
                ' chart1 and getdata2 start with no value. When indicator1 matches no branch they
                ' stay Nothing, which & concatenates as empty text, so the panel and its tooltip
                ' stay blank.
                Dim chart1 As String
                Dim getdata2 As String

                ' Same rounding as the scroll template; example: pushend 3 gives 60 records.
                If Form13.pushend > 0 Then
                    brushendp = 180 / Form13.pushend
                Else
                    brushendp = 180
                End If

                ' Offers the same Ichimoku, ATR trailing stop and Bollinger overlays as the scroll
                ' template, keyed here by indicator0.
                If Form13.indicator0 = 6 Then
                    Dim brushstart As Object
                    Dim brushdomain As Object
                    If Form13.pdata = "Daily" Then
                        brushstart = "0.92"
                        brushdomain = "1.08"
                    Else
                        brushstart = "0.997"
                        brushdomain = "1.003"
                    End If
                    ' As in the scroll template, this y domain overrides getDomain, and
                    ' window.name remembers the previous first-visible reference.
                    brushretp = "
        var ichimokuData = ichimokuIndicator(data);  
        y.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; })*" & brushstart & ", d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; })*" & brushdomain & " ]);
        var intra = '" & Form13.scrolloption & "';
        var reference = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; }) + 1;
        if (window.name > reference) {intra = 'next';}
        window.name = reference;
        if (intra.localeCompare('next') != 0) {
        x.zoomable().clamp(false).domain([data.length-" & brushendp & ", data.length+ichimokuIndicator.kijunSen()]);}  
        svg.selectAll('g.ichimoku').datum(ichimokuData).attr('clip-path', 'url(#clip)').call(ichimoku);
"
                ElseIf Form13.indicator0 = 11 Then
                    brushretp = "
        var atrtrailingstopData = techan.indicator.atrtrailingstop()(data);
        svg.selectAll('g.atrtrailingstop').datum(atrtrailingstopData).attr('clip-path', 'url(#clip)').call(atrtrailingstop);
		var supervalueup = atrtrailingstopData[atrtrailingstopData.length-1].up;
		var supervaluedown = atrtrailingstopData[atrtrailingstopData.length-1].down;
		supervalue = supervalueup !== null ? supervalueup : supervaluedown;
"
                ElseIf Form13.indicator0 = 16 Then
                    brushretp = "
        var bollingerData = techan.indicator.bollinger()(data);
        svg.selectAll('g.bollinger').datum(bollingerData).attr('clip-path', 'url(#clip)').call(bollinger);   
"
                End If

                ' Oscillator panel built from the franklin and zero fields. With every visible
                ' franklin value positive, the domain runs from the lowest zero value to the
                ' larger of the two maxima. With every value negative, it runs from the lowest
                ' franklin value to the highest zero value; otherwise from the lowest franklin
                ' value to the larger maximum. Example: franklin 2 to 8 with zero values of 0
                ' gives [0, 8].
                If Form13.indicator1 = 1 Then
                    chart1 = "if (d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) > 0) {
        y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }), Math.max(d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }) )]);}
        else if (d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) < 0) {
        y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }) ]);}
        else {
        y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), Math.max(d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }) )]);}
        indicator.attr('d', valueline2(data)); 
        zeroline(data);
        momentumarrows(data);
        //indicator1.attr('d', valueline21(data));"
                    ' The tooltip rounds the oscillator to two decimals through the page's
                    ' roundToTwo.
                    getdata2 = "return (date + ' Franklin Oscillator: ' + roundToTwo(data[i].Franklin));"
                ElseIf Form13.indicator1 = 2 Then
                    ' RSI is recomputed from the full data on each draw. Its last value goes into
                    ' indicatorvalue for the right-edge label.
                    chart1 = "var rsiData = techan.indicator.rsi()(data);
        y1.domain(techan.scale.plot.rsi(rsiData).domain());
        svg.selectAll('g.rsi').datum(rsiData).attr('clip-path', 'url(#clip1)').call(rsi);
        indicatorvalue = rsiData[rsiData.length-1].rsi.toFixed(2);"
                    ' Spliced into getdata1, so every hover remaps the whole dataset, sorts it by
                    ' date and runs the RSI again.
                    srdatadef = "
        var accessorx = rsi.accessor();
        rsidata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.rsi()(rsidata);
"
                    ' RSI output starts 14 records after its input, so raw index i maps to
                    ' myData[i-14]. That mapping needs the embedded JSON already in ascending date
                    ' order, because i walks the unsorted records while myData is built from the
                    ' sorted copy. For the first 14 records there is no RSI entry, so only the
                    ' date is returned.
                    getdata2 = "if (i < 14) {return date;} return (date + ' RSI(14): ' + myData[i-14].rsi.toFixed(2));"
                ElseIf Form13.indicator1 = 3 Then
                    ' Fast and slow lines share one domain, running from the smaller of the two
                    ' minima to the larger of the two maxima. Example: fast 10 to 40 and slow 15
                    ' to 50 give [10, 50].
                    chart1 = "var fam = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.fast; });
        var som = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.slow; });
        var stomin = [fam,som];
        var fam = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.fast; });
        var som = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.slow; });
        var stomax = [fam,som];
        y1.domain([d3.min(stomin), d3.max(stomax)]);
        indicator.attr('d', valueline2(data));          
        indicator1.attr('d', valueline21(data));"
                    ' Only the fast value is shown in the tooltip.
                    getdata2 = "return (date + ' Franklin Momentum Oscillator: ' + data[i].Fast);"
                ElseIf Form13.indicator1 = 4 Then
                    ' customindicator 0 or 1 draws one custom line and 2 draws two. Any other
                    ' value leaves chart1 and getdata2 as Nothing.
                    If Form13.customindicator = 0 Or Form13.customindicator = 1 Then
                        chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; }) ]);
        indicator.attr('d', valueline2(data));"
                        getdata2 = "return (date + ' Line1: ' + data[i].Custom1);"
                    ElseIf Form13.customindicator = 2 Then
                        chart1 = "var fam = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; });
        var som = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom2; });
        var stomin = [fam,som];
        var fam = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; });
        var som = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom2; });
        var stomax = [fam,som];
        y1.domain([d3.min(stomin), d3.max(stomax)]);
        indicator.attr('d', valueline2(data));          
        indicator1.attr('d', valueline21(data));"
                        getdata2 = "return (date + ' Line1: ' + data[i].Custom1 + ' Line2: ' + data[i].Custom2);"
                    End If
                ElseIf Form13.indicator1 = 5 Then
                    ' The ADX domain is the lowest and highest of the minusDi, plusDi and adx
                    ' series over all records, not just the visible window.
                    chart1 = "var adxData = techan.indicator.adx()(data);
        y1.domain([Math.min(d3.min(adxData, function (d) { return d.minusDi; }), d3.min(adxData, function (d) { return d.plusDi; }), d3.min(adxData, function (d) { return d.adx; })), Math.max(d3.max(adxData, function (d) { return d.minusDi; }), d3.max(adxData, function (d) { return d.plusDi; }), d3.max(adxData, function (d) { return d.adx; })) ]);
        svg.selectAll('g.adx').datum(adxData).attr('clip-path', 'url(#clip1)').call(adx);
        indicatorvalue = adxData[adxData.length-1].adx.toFixed(2);"
                    ' Builds a date-sorted copy on every hover for the tooltip, as the RSI branch
                    ' does.
                    srdatadef = "
        var accessorx = adx.accessor();
        adxdata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.adx()(adxdata);
"
                    ' Raw index i maps to myData[i-28], so the embedded JSON must already be in
                    ' ascending date order, as with the RSI tooltip.
                    getdata2 = "return (date + ' ADX: ' + myData[i-28].adx.toFixed(2) + ' Plus: ' + myData[i-28].plusDi.toFixed(2) + ' Minus: ' + myData[i-28].minusDi.toFixed(2));"
                ElseIf Form13.indicator1 = 7 Then
                    ' MACD is computed over a window starting 33 records before the first visible
                    ' id, so the averages are warmed up by the first plotted bar. Example: start
                    ' 100 and end 150 slice records 67 to 151; a start of 33 or less slices from
                    ' record 0. indicatorvalue takes the last MACD value of that window.
                    chart1 = "var macdData;
		var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
		if (start > 33) {
		macdData = techan.indicator.macd()(data.slice(start-33,end+2));}	
		else {
		macdData = techan.indicator.macd()(data.slice(0,end+2));}	
		y1.domain([Math.min(d3.min(macdData, function (d) { return d.macd; }), d3.min(macdData, function (d) { return d.signal; }), d3.min(macdData, function (d) { return d.difference; })), Math.max(d3.max(macdData, function (d) { return d.macd; }), d3.max(macdData, function (d) { return d.signal; }), d3.max(macdData, function (d) { return d.difference; })) ]);
		svg.selectAll('g.macd').datum(macdData).attr('clip-path', 'url(#clip1)').call(macd);
        indicatorvalue = macdData[macdData.length-1].macd.toFixed(2);"
                    srdatadef = "var accessorx = macd.accessor();
        macddata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.macd()(macddata);"
                    ' Raw index i maps to myData[i-33], with the same ascending-order requirement
                    ' as the other sorted tooltips.
                    getdata2 = "return (date + ' MACD(12,26): ' + myData[i-33].macd.toFixed(2) + ' signal: ' + myData[i-33].signal.toFixed(2));"
                ElseIf Form13.indicator1 = 8 Then
                    ' Two Aroon lines share one domain taken from the aroon field alone.
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.aroon; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.aroon; }) ]);
        indicator.attr('d', valueline2(data));
        indicator1.attr('d', valueline21(data));"
                    getdata2 = "return (date + ' Aroon(25): ' + data[i].Aroon);"
                ElseIf Form13.indicator1 = 9 Then
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.mfi; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.mfi; }) ]);
        indicator.attr('d', valueline2(data));"
                    getdata2 = "return (date + ' MFI(14): ' + data[i].Mfi);"
                ElseIf Form13.indicator1 = 10 Then
                    ' Runs two ATR computations. fullatrData covers all records and supplies the
                    ' latest value for the label. atrData covers the visible range plus 14 warm-up
                    ' records and is what gets plotted. Example: start 50 and end 120 slice
                    ' records 36 to 121.
                    chart1 = "var fullatrData = techan.indicator.atr()(data);
        var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var atrData;
        if (start > 14) {atrData = techan.indicator.atr()(data.slice(start-14,end+2));}
        else {atrData = techan.indicator.atr()(data.slice(0,end+2));}   
        y1.domain(techan.scale.plot.atr(atrData).domain());
	    svg.selectAll('g.atr').datum(atrData).attr('clip-path', 'url(#clip1)').call(atr);
        indicatorvalue = fullatrData[fullatrData.length-1].value.toFixed(2);"
                    srdatadef = "
        var accessorx = atr.accessor();
        atrdata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.atr()(atrdata);
"
                    ' Raw index i maps to myData[i-14], matching the 14-record lead of the ATR
                    ' output.
                    getdata2 = "return (date + ' ATR(14): ' + myData[i-14].value.toFixed(2));"
                ElseIf Form13.indicator1 = 12 Then
                    ' Two rate-of-change lines share a domain taken from the roc field alone.
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.roc; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.roc; }) ]);
        indicator.attr('d', valueline2(data));
        indicator1.attr('d', valueline21(data));"
                    getdata2 = "return (date + ' PROC(12): ' + data[i].Proc);"
                ElseIf Form13.indicator1 = 13 Then
                    ' Single money-flow line scaled to the visible cmf range.
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.cmf; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.cmf; }) ]);
        indicator.attr('d', valueline2(data));"
                    getdata2 = "return (date + ' CMF(21): ' + data[i].Cmf);"
                End If

                ' Same moving-average selection as the scroll template.
                If Form13.emacount = 1 Or Form13.smacount = 1 Then
                    brushma = "emaline1.attr('d', valueline3(data)).attr('clip-path', 'url(#clip)');"
                ElseIf Form13.emacount = 2 Or Form13.smacount = 2 Then
                    brushma = "emaline1.attr('d', valueline3(data)).attr('clip-path', 'url(#clip)');	 
         emaline2.attr('d', valueline4(data)).attr('clip-path', 'url(#clip)');"
                End If

                ' One-panel template. It adds a second label, coordsText1, filled by getdata1, and
                ' a vertical guide line. With the pointer above height (price panel) the guide
                ' crosses the lower panel from height to height1; otherwise it crosses the price
                ' panel from 0 to height+25. draw runs chart1 before the overlay and price series
                ' and also redraws the y1 axes and crosshair1. zeroline colours each segment red
                ' where franklin is below zero; momentumarrows moves zeroup-0 bars off-screen.
                Return "
    function roundToTwo(num) {    
        return +(Math.round(num + 'e+2')  + 'e-2');
    }

    function loading() {
     canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}

    function spin(selection, duration) {
        selection.transition()
            .ease(d3.easeLinear)
            .duration(duration)
            .attrTween('transform', function() {
                return d3.interpolateString('rotate(0)', 'rotate(360)');
            });

        setTimeout(function() { spin(selection, duration); }, duration);
    }

    function enter() {
        coordsText.style('display', 'inline');
        coordsText1.style('display', 'inline');
    }

    function out() {
		svg.selectAll('line#crossline').remove();	
        coordsText.text(' ');
        coordsText.style('display', 'none');
        coordsText1.style('display', 'none');
    }

    function move(coords) {
        coordsText.text(getdata(timeAnnotation.format()(coords.x)));
        coordsText1.text(getdata1(timeAnnotation.format()(coords.x)));
		svg.selectAll('line#crossline').remove();	 
		if(d3.mouse(this)[1] < height){
		  svg.append('line').attr('id','crossline').attr('x1', d3.mouse(this)[0]).attr('y1', height).attr('x2', d3.mouse(this)[0]).attr('y2', height1);}
		else {
		  svg.append('line').attr('id','crossline').attr('x1', d3.mouse(this)[0]).attr('y1', 0).attr('x2', d3.mouse(this)[0]).attr('y2', height+25);}
    }
  
    function brushed() {
        var zoomable = x.zoomable(),
            zoomable2 = x2.zoomable();

        zoomable.domain(zoomable2.domain());
        if(d3.event.selection !== null) zoomable.domain(d3.event.selection.map(zoomable.invert));
        draw();
    }

    function draw() {       
        var candlestickSelection = focus.select('g.candlestick'),
        data = candlestickSelection.datum();
        //y.domain(techan.scale.plot.ohlc(data.slice.apply(data, x.zoomable().domain()), candlestick.accessor()).domain()); 
        getDomain();
        yVolume.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.volume; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.volume; }) ]);
        " & trendline & "
        " & chart1 & "
        " & brushretp & "
        " & brushma & "
        " & chart & "
        nxtline.attr('d', nextsignalline(data.filter(function(d){return d.next != 0}))).attr('clip-path', 'url(#clip)');
        stpline.attr('d', stoplossline(data.filter(function(d){return d.stpl != 0}))).attr('clip-path', 'url(#clip)');
        tgtline.attr('d', targetline(data.filter(function(d){return d.tgt != 0}))).attr('clip-path', 'url(#clip)');
        vscale.call(volumeAxis);
        focus.select('g.volume').call(volume);    
        focus.select('g.x.axis').call(xAxis);  
        xtscale.call(xTopAxis);    
        yrscale.call(yRightAxis);
        //yrscale.call(percentAxis);
        ylscale.call(yAxis);
        y1rscale.call(y1RightAxis);
        y1lscale.call(yAxis1);
        " & sline & " 
        " & crosshair & " 
        svg.append('g').attr('class', 'crosshair').call(crosshair1);
        " & tradearrow & " 
        brushEnds();        
    }

    function getDomain() {
        var low = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; });
        var high = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; });	
    	var stpldata = data.slice.apply(data, x.zoomable().domain()).filter(function(d){return d.stpl != 0});
    	var stplhigh = d3.max(stpldata, function (d) { return d.stpl; });
    	var stpllow = d3.min(stpldata, function (d) { return d.stpl; });
    	var targdata = data.slice.apply(data, x.zoomable().domain()).filter(function(d){return d.tgt != 0});
    	var targhigh = d3.max(targdata, function (d) { return d.tgt; });
    	var targlow = d3.min(targdata, function (d) { return d.tgt; });
    	if (isNaN(targhigh)){ targhigh = high;}
    	if (isNaN(stplhigh)){ stplhigh = high;}
    	if (isNaN(targlow)){ targlow = low;}
    	if (isNaN(stpllow)){ stpllow = low;}
    	var domMin = d3.min([low, high, stplhigh, stpllow, targhigh, targlow],function (d) { return d; });
    	var domMax = d3.max([low, high, stplhigh, stpllow, targhigh, targlow],function (d) { return d; });
    	y.domain([domMin,domMax]);
	}

    function brushEnds() {
        var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });

        var max = " & Form13.totalrecords - 2 & "
        var laststart = " & Form13.brushstart & "
        var lastend = " & Form13.brushend & "
        var pushend = " & Form13.pushend & "
        var lastsize = lastend - laststart;
        var size = end - start;
        if (end < max){
        window.external.GetBrushEnd(start + ',' + end);}
        else if (end == max && (lastsize == 0 || pushend < 2)) {
        window.external.GetBrushEnd(start + ',' + end);}

        " & brushret & " 
        
        if (firstscroll == 0) {    
        firstdate.datum([{value: x.domain()[d3.min(data, function (d) { return d.id; }) + 1]}]).call(timeTopAnnotation);}
        else {
        firstdate.datum([{value: x2.domain()[start + 1]}]).call(timeTopAnnotation);}
        lastdate.datum([{value: x2.domain()[end + 1]}]).call(timeTopAnnotation);
        var ifirst = srdata(start + 1).split('-'); 
        firstclose.datum([{value: ifirst[6]}]).call(ohlcAnnotation);
        var ilast = srdata(end + 1).split('-');
        lastclose.datum([{value: ilast[6]}]).call(ohlcRightAnnotation);
        if (end == max) {indicatorclose1.datum([{value: indicatorvalue}]).call(ohlcRightAnnotation1);
		superindicatorclose.datum([{value: supervalue}]).call(SUPERRightAnnotation);}
        else if (end < max) {indicatorclose1.datum([{value: 1000}]).call(ohlcRightAnnotation1);
		superindicatorclose.datum([{value: -1000}]).call(SUPERRightAnnotation);}

        " & supst & " 
    }

   " & coordtrendline & "

    function drag(d) {
        var srvalue = d.value;
        window.external.supres(srvalue);
    }

   function getsuplevel(d) {
    mysuplevel = d;
   }
    function sendsuplevel() {
   return mysuplevel;
   }  
   function getreslevel(d) {
    myreslevel = d;
   }
   function sendreslevel() {
   return myreslevel;
   }  

   function dragenter(d) {
        window.external.srdragenter(d.value);
    }

    function srdata(d) {
      " & Form13.fulljsondata & "
        return (data[d].Instant);
    }

   function trendenter(d) {
        coordsText.style('display', 'inline');
        dragText(d);
    }

   " & arrowenter & " 

    function dragText(d) {
        " & timeFormat & "
        trendtimeFormat = d3.timeFormat('%d-%b-%Y %H:%M.%S');
        window.external.GetTrendLineData(trendtimeFormat(d.start.date) + ',' + d.start.value + ',' + trendtimeFormat(d.end.date) + ',' + d.end.value);
        coordsText.text(
            'Start: [' + timeFormat(d.start.date) + ', ' + roundToTwo(d.start.value) +
            '] End: [' + timeFormat(d.end.date) + ', ' + roundToTwo(d.end.value) + ']'
        );
    }

   function mousemove() {
      const x0 = x.invert(d3.mouse(this)[0]);
      const i = bisectDate(data, x0, 1);
      const d0 = data[i - 1];
      const d1 = data[i];
      const d = x0 - d0.date > d1.date - x0 ? d1 : d0;
      coordsText.text('Close: ' + d.close);
    };

    function zeroline(data) {
    
		var lineData = data.map(function (point, index, arr) {
		var next = arr[index + 1],
			prev = arr[index - 1];
		return {
			x: point.date,
			y: point.franklin,
			x1: point.date,
			y1: point.zero,
			x2: (next) ? next.date : prev.date,
			y2: (next) ? next.zero : prev.zero
		};
		});

		svg.selectAll('line#zeroline').remove();

		var lines = svg.selectAll('null')
			.data(lineData)
			.enter()
			.append('line')
			.attr('x1', function(d) { return x(d.x1); })
			.attr('y1', function(d) { return y1(d.y1); })
			.attr('x2', function(d) { return x(d.x2); })
			.attr('y2', function(d) { return y1(d.y2); })
			.attr('class', 'line')
			.attr('id','zeroline')
			.attr('clip-path', 'url(#clip1)')
			.attr('stroke-width', '2px')
			.attr('stroke', function (d) {
				return ( d.y < d.y1 ? 'red' : 'green');
			});
    }

	function momentumarrows(data) {

		var arrow = techan.svg.arrow().height(15).width(15);				  
		svg.selectAll('path#arrow').remove(); 
		svg.selectAll('path.arrow')
			.data(data.slice.apply(data, x.zoomable().domain()))
			.enter()
			.append('path')
			.attr('id', 'arrow')
			.attr('d', arrow)
			.attr('class', function(d) {return ( d.zeroup == 1 ? 'up' : 'down')})
			.attr('transform', function(d) {
				if (d.zeroup == 1){
				return 'translate(' + x(d.date) + ', ' + y1(d.zero) + ') rotate(' + 0 + ')';
				}
				if (d.zeroup == 2){
				return 'translate(' + x(d.date) + ', ' + y1(d.zero) + ') rotate(' + 180 + ')';
				}
				if (d.zeroup == 0){
				return 'translate(' + -50 + ', ' + -150 + ') rotate(' + 180 + ')';
				}
			});
	}
   
    function getdata(date) {

            " & Form13.fulljsondata & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                return (date + ' Open: ' + data[i].Open + ', High: ' + data[i].High + ', Low: ' + data[i].Low + ', Close: ' + data[i].Close + ', Vol: ' + data[i].Volume);
              }
            }
          }

    function getdata1(date) {

            " & Form13.fulljsondata & srdatadef & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                " & getdata2 & "
              }
            }
          }
"
            End If

            ' Price chart with two lower panels. indicator2 fills the y0 panel through chart0 and
            ' getdata0, and indicator1 fills the y1 panel through chart1 and getdata1. The overlay
            ' again comes from indicator0.
            If String.Equals(mycode, "twoindicatorcode") Then

                Dim srdatadef0 As String = ""
                Dim srdatadef1 As String = ""
                Dim brushretp As String = ""
                Dim brushma As String = ""
                Dim brushendp As Integer
                ' As in the one-panel template, an unmatched indicator code leaves these as
                ' Nothing, which concatenates as empty text.
                Dim chart0 As String
                Dim chart1 As String
                Dim getdata0 As String
                Dim getdata1 As String

                ' Same integer rounding of 180 / pushend as the other templates.
                If Form13.pushend > 0 Then
                    brushendp = 180 / Form13.pushend
                Else
                    brushendp = 180
                End If

                ' Same overlay choice and padding as the one-panel template.
                If Form13.indicator0 = 6 Then
                    Dim brushstart As Object
                    Dim brushdomain As Object
                    If Form13.pdata = "Daily" Then
                        brushstart = "0.92"
                        brushdomain = "1.08"
                    Else
                        brushstart = "0.997"
                        brushdomain = "1.003"
                    End If
                    ' This y domain again replaces the one getDomain set, and the window.name
                    ' check decides whether the x domain is reset.
                    brushretp = "
        var ichimokuData = ichimokuIndicator(data);  
        y.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; })*" & brushstart & ", d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; })*" & brushdomain & " ]);
        var intra = '" & Form13.scrolloption & "';
        var reference = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; }) + 1;
        if (window.name > reference) {intra = 'next';}
        window.name = reference;
        if (intra.localeCompare('next') != 0) {
        x.zoomable().clamp(false).domain([data.length-" & brushendp & ", data.length+ichimokuIndicator.kijunSen()]);}  
        svg.selectAll('g.ichimoku').datum(ichimokuData).attr('clip-path', 'url(#clip)').call(ichimoku);
"
                ElseIf Form13.indicator0 = 11 Then
                    brushretp = "
        var atrtrailingstopData = techan.indicator.atrtrailingstop()(data);
        svg.selectAll('g.atrtrailingstop').datum(atrtrailingstopData).attr('clip-path', 'url(#clip)').call(atrtrailingstop);
		var supervalueup = atrtrailingstopData[atrtrailingstopData.length-1].up;
		var supervaluedown = atrtrailingstopData[atrtrailingstopData.length-1].down;
		supervalue = supervalueup !== null ? supervalueup : supervaluedown;
"
                ElseIf Form13.indicator0 = 16 Then
                    brushretp = "        var bollingerData = techan.indicator.bollinger()(data);
        svg.selectAll('g.bollinger').datum(bollingerData).attr('clip-path', 'url(#clip)').call(bollinger);   
"
                End If

                ' Here the positive and mixed cases take only the franklin maximum as the top of
                ' the domain. The one-panel version also compares the zero series' maximum.
                If Form13.indicator1 = 1 Then
                    chart1 = "if (d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) > 0) {
        y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) ]);}
        else if (d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) < 0) {
        y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }) ]);}
        else {
        y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) ]);}
        indicator1.attr('d', valueline1(data)); 
        zeroline(data);
        momentumarrows(data);
        //indicator11.attr('d', valueline11(data));"
                    getdata1 = "return (date + ' Franklin Oscillator: ' + roundToTwo(data[i].Franklin));"
                ElseIf Form13.indicator1 = 2 Then
                    chart1 = "var rsiData = techan.indicator.rsi()(data);
        y1.domain(techan.scale.plot.rsi(rsiData).domain());
        svg.selectAll('g.rsi').datum(rsiData).attr('clip-path', 'url(#clip1)').call(rsi);
        indicatorvalue1 = rsiData[rsiData.length-1].rsi.toFixed(2);"
                    srdatadef1 = "
        var accessorx = rsi.accessor();
        rsidata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.rsi()(rsidata);
"
                    ' Same 14-record guard and offset as the one-panel RSI tooltip.
                    getdata1 = "if (i < 14) {return date;} return (date + ' RSI(14): ' + myData[i-14].rsi.toFixed(2));"
                ElseIf Form13.indicator1 = 3 Then
                    ' In this template the fast/slow choice also draws the zero-line segments and
                    ' momentum arrows on y1.
                    chart1 = "var fam = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.fast; });
        var som = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.slow; });
        var stomin = [fam,som];
        var fam = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.fast; });
        var som = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.slow; });
        var stomax = [fam,som];
        y1.domain([d3.min(stomin), d3.max(stomax)]);
        indicator1.attr('d', valueline1(data));
        zeroline(data);
        momentumarrows(data);
        //indicator11.attr('d', valueline11(data));"
                    getdata1 = "return (date + ' Franklin Momentum Oscillator: ' + data[i].Fast);"
                ElseIf Form13.indicator1 = 4 Then
                    If Form13.customindicator = 0 Or Form13.customindicator = 1 Then
                        chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; }) ]);
        indicator1.attr('d', valueline1(data));"
                        getdata1 = "return (date + ' Line1: ' + data[i].Custom1);"
                    ElseIf Form13.customindicator = 2 Then
                        ' The domain spans both custom fields, while only the indicator1 path is
                        ' redrawn.
                        chart1 = "var fam = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; });
        var som = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom2; });
        var stomin = [fam,som];
        var fam = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; });
        var som = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom2; });
        var stomax = [fam,som];
        y1.domain([d3.min(stomin), d3.max(stomax)]);
        indicator1.attr('d', valueline1(data));      
        //zeroline(data);   
        //momentumarrows(data); 
        //indicator11.attr('d', valueline11(data));"
                        getdata1 = "return (date + ' Line1: ' + data[i].Custom1 + ' Line2: ' + data[i].Custom2);"
                    End If
                ElseIf Form13.indicator1 = 5 Then
                    ' ADX on the y1 panel; its last value goes into indicatorvalue1 for the lower
                    ' right-edge label.
                    chart1 = "var adxData = techan.indicator.adx()(data);
        y1.domain([Math.min(d3.min(adxData, function (d) { return d.minusDi; }), d3.min(adxData, function (d) { return d.plusDi; }), d3.min(adxData, function (d) { return d.adx; })), Math.max(d3.max(adxData, function (d) { return d.minusDi; }), d3.max(adxData, function (d) { return d.plusDi; }), d3.max(adxData, function (d) { return d.adx; })) ]);
        svg.selectAll('g.adx').datum(adxData).attr('clip-path', 'url(#clip1)').call(adx);
        indicatorvalue1 = adxData[adxData.length-1].adx.toFixed(2);"
                    srdatadef1 = "
        var accessorx = adx.accessor();
        adxdata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.adx()(adxdata);
"
                    getdata1 = "return (date + ' ADX: ' + myData[i-28].adx.toFixed(2) + ' Plus: ' + myData[i-28].plusDi.toFixed(2) + ' Minus: ' + myData[i-28].minusDi.toFixed(2));"
                ElseIf Form13.indicator1 = 7 Then
                    ' Same 33-record MACD warm-up as before, with the result stored in
                    ' indicatorvalue1.
                    chart1 = "var macdData;
		var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
		if (start > 33) {
		macdData = techan.indicator.macd()(data.slice(start-33,end+2));}	
		else {
		macdData = techan.indicator.macd()(data.slice(0,end+2));}	
		y1.domain([Math.min(d3.min(macdData, function (d) { return d.macd; }), d3.min(macdData, function (d) { return d.signal; }), d3.min(macdData, function (d) { return d.difference; })), Math.max(d3.max(macdData, function (d) { return d.macd; }), d3.max(macdData, function (d) { return d.signal; }), d3.max(macdData, function (d) { return d.difference; })) ]);
		svg.selectAll('g.macd').datum(macdData).attr('clip-path', 'url(#clip1)').call(macd);
        indicatorvalue1 = macdData[macdData.length-1].macd.toFixed(2);"
                    srdatadef1 = "var accessorx = macd.accessor();
        macddata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.macd()(macddata);"
                    getdata1 = "return (date + ' MACD(12,26): ' + myData[i-33].macd.toFixed(2) + ' signal: ' + myData[i-33].signal.toFixed(2));"
                ElseIf Form13.indicator1 = 8 Then
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.aroon; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.aroon; }) ]);
        indicator1.attr('d', valueline1(data));
        indicator11.attr('d', valueline11(data));"
                    getdata1 = "return (date + ' Aroon(25): ' + data[i].Aroon);"
                ElseIf Form13.indicator1 = 9 Then
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.mfi; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.mfi; }) ]);
        indicator1.attr('d', valueline1(data));"
                    getdata1 = "return (date + ' MFI(14): ' + data[i].Mfi);"
                ElseIf Form13.indicator1 = 10 Then
                    ' Same ATR split as the one-panel template: full data for the label, a window
                    ' with 14 warm-up records for the plot.
                    chart1 = "var fullatrData = techan.indicator.atr()(data);
        var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var atrData;
        if (start > 14) {atrData = techan.indicator.atr()(data.slice(start-14,end+2));}
        else {atrData = techan.indicator.atr()(data.slice(0,end+2));}   
        y1.domain(techan.scale.plot.atr(atrData).domain());
	    svg.selectAll('g.atr').datum(atrData).attr('clip-path', 'url(#clip1)').call(atr);
        indicatorvalue1 = fullatrData[fullatrData.length-1].value.toFixed(2);"
                    srdatadef1 = "
        var accessorx = atr.accessor();
        atrdata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.atr()(atrdata);
"
                    getdata1 = "return (date + ' ATR(14): ' + myData[i-14].value.toFixed(2));"
                ElseIf Form13.indicator1 = 12 Then
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.roc; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.roc; }) ]);
        indicator1.attr('d', valueline1(data));
        indicator11.attr('d', valueline11(data));"
                    getdata1 = "return (date + ' PROC(12): ' + data[i].Proc);"
                ElseIf Form13.indicator1 = 13 Then
                    chart1 = "y1.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.cmf; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.cmf; }) ]);
        indicator1.attr('d', valueline1(data));"
                    getdata1 = "return (date + ' CMF(21): ' + data[i].Cmf);"
                End If

                ' indicator2 options mirror indicator1 but draw on y0, clip to #clip0 and store
                ' values in indicatorvalue0. The franklin choice here draws the indicator0 and
                ' indicator01 paths only, because zeroline and momentumarrows plot against y1.
                If Form13.indicator2 = 1 Then
                    chart0 = "if (d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) > 0) {
        y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) ]);}
        else if (d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) < 0) {
        y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.zero; }) ]);}
        else {
        y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.franklin; }) ]);}
        indicator0.attr('d', valueline0(data));
        indicator01.attr('d', valueline01(data));"
                    getdata0 = "return (date + ' Franklin Oscillator: ' + roundToTwo(data[i].Franklin));"
                ElseIf Form13.indicator2 = 2 Then
                    ' If both panels pick RSI, both fragments bind to the same 'g.rsi' selection
                    ' in one draw pass.
                    chart0 = "var rsiData = techan.indicator.rsi()(data);
        y0.domain(techan.scale.plot.rsi(rsiData).domain());
        svg.selectAll('g.rsi').datum(rsiData).attr('clip-path', 'url(#clip0)').call(rsi);
        indicatorvalue0 = rsiData[rsiData.length-1].rsi.toFixed(2);"
                    srdatadef0 = "
        var accessorx = rsi.accessor();
        rsidata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.rsi()(rsidata);
"
                    getdata0 = "if (i < 14) {return date;} return (date + ' RSI(14): ' + myData[i-14].rsi.toFixed(2));"
                ElseIf Form13.indicator2 = 3 Then
                    chart0 = "var fam = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.fast; });
        var som = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.slow; });
        var stomin = [fam,som];
        var fam = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.fast; });
        var som = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.slow; });
        var stomax = [fam,som];
        y0.domain([d3.min(stomin), d3.max(stomax)]);
        indicator0.attr('d', valueline0(data));
        indicator01.attr('d', valueline01(data));"
                    getdata0 = "return (date + ' Franklin Momentum Oscillator: ' + data[i].Fast);"
                ElseIf Form13.indicator2 = 4 Then
                    If Form13.customindicator = 0 Or Form13.customindicator = 1 Then
                        chart0 = "y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; }) ]);
        indicator0.attr('d', valueline0(data));"
                        getdata0 = "return (date + ' Line1: ' + data[i].Custom1);"
                    ElseIf Form13.customindicator = 2 Then
                        chart0 = "var fam = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; });
        var som = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom2; });
        var stomin = [fam,som];
        var fam = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom1; });
        var som = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.custom2; });
        var stomax = [fam,som];
        y0.domain([d3.min(stomin), d3.max(stomax)]);
        indicator0.attr('d', valueline0(data));          
        indicator01.attr('d', valueline01(data));"
                        getdata0 = "return (date + ' Line1: ' + data[i].Custom1 + ' Line2: ' + data[i].Custom2);"
                    End If
                ElseIf Form13.indicator2 = 5 Then
                    chart0 = "var adxData = techan.indicator.adx()(data);
        //y0.domain(techan.scale.plot.adx(adxData).domain());
        y0.domain([Math.min(d3.min(adxData, function (d) { return d.minusDi; }), d3.min(adxData, function (d) { return d.plusDi; }), d3.min(adxData, function (d) { return d.adx; })), Math.max(d3.max(adxData, function (d) { return d.minusDi; }), d3.max(adxData, function (d) { return d.plusDi; }), d3.max(adxData, function (d) { return d.adx; })) ]);
        svg.selectAll('g.adx').datum(adxData).attr('clip-path', 'url(#clip0)').call(adx);
        indicatorvalue0 = adxData[adxData.length-1].adx.toFixed(2);"
                    ' Sorted copy for the y0 tooltip, rebuilt on each hover like the y1 version.
                    srdatadef0 = "
        var accessorx = adx.accessor();
        adxdata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.adx()(adxdata);
"
                    getdata0 = "return (date + ' ADX: ' + myData[i-28].adx.toFixed(2) + ' Plus: ' + myData[i-28].plusDi.toFixed(2) + ' Minus: ' + myData[i-28].minusDi.toFixed(2));"
                ElseIf Form13.indicator2 = 7 Then
                    ' MACD for the y0 panel uses the same 33-record warm-up window.
                    chart0 = "var macdData;
		var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
		if (start > 33) {
		macdData = techan.indicator.macd()(data.slice(start-33,end+2));}	
		else {
		macdData = techan.indicator.macd()(data.slice(0,end+2));}	
		y0.domain([Math.min(d3.min(macdData, function (d) { return d.macd; }), d3.min(macdData, function (d) { return d.signal; }), d3.min(macdData, function (d) { return d.difference; })), Math.max(d3.max(macdData, function (d) { return d.macd; }), d3.max(macdData, function (d) { return d.signal; }), d3.max(macdData, function (d) { return d.difference; })) ]);
		svg.selectAll('g.macd').datum(macdData).attr('clip-path', 'url(#clip0)').call(macd);
        indicatorvalue0 = macdData[macdData.length-1].macd.toFixed(2);"
                    srdatadef0 = "var accessorx = macd.accessor();
        macddata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.macd()(macddata);"
                    getdata0 = "return (date + ' MACD(12,26): ' + myData[i-33].macd.toFixed(2) + ' signal: ' + myData[i-33].signal.toFixed(2));"
                ElseIf Form13.indicator2 = 8 Then
                    chart0 = "y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.aroon; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.aroon; }) ]);
        indicator0.attr('d', valueline0(data));
        indicator01.attr('d', valueline01(data));"
                    getdata0 = "return (date + ' Aroon(25): ' + data[i].Aroon);"
                ElseIf Form13.indicator2 = 9 Then
                    chart0 = "y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.mfi; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.mfi; }) ]);
        indicator0.attr('d', valueline0(data));"
                    getdata0 = "return (date + ' MFI(14): ' + data[i].Mfi);"
                ElseIf Form13.indicator2 = 10 Then
                    ' ATR for the y0 panel: full-data value for the label, windowed data for the
                    ' plot.
                    chart0 = "var fullatrData = techan.indicator.atr()(data);
        var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var atrData;
        if (start > 14) {atrData = techan.indicator.atr()(data.slice(start-14,end+2));}
        else {atrData = techan.indicator.atr()(data.slice(0,end+2));}   
        y0.domain(techan.scale.plot.atr(atrData).domain());
	    svg.selectAll('g.atr').datum(atrData).attr('clip-path', 'url(#clip0)').call(atr);
        indicatorvalue0 = fullatrData[fullatrData.length-1].value.toFixed(2);"
                    srdatadef0 = "
        var accessorx = atr.accessor();
        atrdata = data.map(function(d) {
            return {
                date: parseDate(d.Date),
                volume: +d.Volume,
                open: +d.Open,
                high: +d.High,
                low: +d.Low,
                close: +d.Close
            };
        }).sort(function(a, b) { return d3.ascending(accessorx.d(a), accessorx.d(b)); });       
         var myData = techan.indicator.atr()(atrdata);
"
                    getdata0 = "return (date + ' ATR(14): ' + myData[i-14].value.toFixed(2));"
                ElseIf Form13.indicator2 = 12 Then
                    chart0 = "y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.roc; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.roc; }) ]);
        indicator0.attr('d', valueline0(data));
        indicator01.attr('d', valueline01(data));"
                    getdata0 = "return (date + ' PROC(12): ' + data[i].Proc);"
                ElseIf Form13.indicator2 = 13 Then
                    chart0 = "y0.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.cmf; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.cmf; }) ]);
        indicator0.attr('d', valueline0(data));"
                    getdata0 = "return (date + ' CMF(21): ' + data[i].Cmf);"
                End If

                ' Same moving-average selection as the other templates.
                If Form13.emacount = 1 Or Form13.smacount = 1 Then
                    brushma = "emaline1.attr('d', valueline3(data)).attr('clip-path', 'url(#clip)');"
                ElseIf Form13.emacount = 2 Or Form13.smacount = 2 Then
                    brushma = "emaline1.attr('d', valueline3(data)).attr('clip-path', 'url(#clip)');	 
         emaline2.attr('d', valueline4(data)).attr('clip-path', 'url(#clip)');"
                End If

                ' Two-panel template with three guide-line cases. With the pointer in the price
                ' panel (below height), one line crosses both lower panels from height to height1.
                ' Between height and height0, one line covers the price panel and another the y1
                ' panel. Anywhere else, including exactly at height, it spans 0 to height0+25.
                ' draw runs chart0 before chart1 and redraws both panels' axes and crosshairs.
                Return "
    function roundToTwo(num) {    
        return +(Math.round(num + 'e+2')  + 'e-2');
    }

    function loading() {
    canvas.append('path').datum({endAngle: 0.33*tau}).attr('class', 'loader').attr('d', arc).call(spin, 1500);}

    function spin(selection, duration) {
        selection.transition()
            .ease(d3.easeLinear)
            .duration(duration)
            .attrTween('transform', function() {
                return d3.interpolateString('rotate(0)', 'rotate(360)');
            });

        setTimeout(function() { spin(selection, duration); }, duration);
    }

    function enter() {
        coordsText.style('display', 'inline');
        coordsText0.style('display', 'inline');
        coordsText1.style('display', 'inline');
    }

    function out() {
		svg.selectAll('line#crossline').remove();
        coordsText.text(' ');
        coordsText.style('display', 'none');
        coordsText0.style('display', 'none');
        coordsText1.style('display', 'none');
    }

    function move(coords) {
        coordsText.text(getdata(timeAnnotation.format()(coords.x)));
        coordsText0.text(getdata0(timeAnnotation.format()(coords.x)));
        coordsText1.text(getdata1(timeAnnotation.format()(coords.x)));
		svg.selectAll('line#crossline').remove();	 
		if(d3.mouse(this)[1] < height){
		  svg.append('line').attr('x1', d3.mouse(this)[0]).attr('y1', height).attr('x2', d3.mouse(this)[0]).attr('y2', height1).attr('id', 'crossline');}
		else if(d3.mouse(this)[1] > height && d3.mouse(this)[1] < height0){
		  svg.append('line').attr('x1', d3.mouse(this)[0]).attr('y1', 0).attr('x2', d3.mouse(this)[0]).attr('y2', height+25).attr('id', 'crossline');
		  svg.append('line').attr('x1', d3.mouse(this)[0]).attr('y1', height0).attr('x2', d3.mouse(this)[0]).attr('y2', height1).attr('id', 'crossline');}
		else {
		  svg.append('line').attr('x1', d3.mouse(this)[0]).attr('y1', 0).attr('x2', d3.mouse(this)[0]).attr('y2', height0+25).attr('id', 'crossline');}
    }
  
    function brushed() {
        var zoomable = x.zoomable(),
            zoomable2 = x2.zoomable();

        zoomable.domain(zoomable2.domain());
        if(d3.event.selection !== null) zoomable.domain(d3.event.selection.map(zoomable.invert));
        draw();
    }
   
    function draw() {
        var candlestickSelection = focus.select('g.candlestick'),
        data = candlestickSelection.datum();
        //y.domain(techan.scale.plot.ohlc(data.slice.apply(data, x.zoomable().domain()), candlestick.accessor()).domain()); 
        getDomain();
        yVolume.domain([d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.volume; }), d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.volume; }) ]);
        " & trendline & "
        " & brushretp & "
        " & chart0 & "
        " & chart1 & "
        " & brushma & "
        " & chart & "
        nxtline.attr('d', nextsignalline(data.filter(function(d){return d.next != 0}))).attr('clip-path', 'url(#clip)');
        stpline.attr('d', stoplossline(data.filter(function(d){return d.stpl != 0}))).attr('clip-path', 'url(#clip)');
        tgtline.attr('d', targetline(data.filter(function(d){return d.tgt != 0}))).attr('clip-path', 'url(#clip)');
        vscale.call(volumeAxis);
        focus.select('g.volume').call(volume);    
        focus.select('g.x.axis').call(xAxis);  
        xtscale.call(xTopAxis);    
        yrscale.call(yRightAxis);
        ylscale.call(yAxis);
        xaxis0.call(xAxis);
        y0rscale.call(y0RightAxis);
        y0lscale.call(yAxis0);
        y1rscale.call(y1RightAxis);
        y1lscale.call(yAxis1);                         
        " & sline & " 
        " & crosshair & " 
        svg.append('g').attr('class', 'crosshair').call(crosshair0);
        svg.append('g').attr('class', 'crosshair').call(crosshair1);
        " & tradearrow & " 
        brushEnds();
    }

    function getDomain() {
        var low = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.low; });
        var high = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.high; });	
    	var stpldata = data.slice.apply(data, x.zoomable().domain()).filter(function(d){return d.stpl != 0});
    	var stplhigh = d3.max(stpldata, function (d) { return d.stpl; });
    	var stpllow = d3.min(stpldata, function (d) { return d.stpl; });
    	var targdata = data.slice.apply(data, x.zoomable().domain()).filter(function(d){return d.tgt != 0});
    	var targhigh = d3.max(targdata, function (d) { return d.tgt; });
    	var targlow = d3.min(targdata, function (d) { return d.tgt; });
    	if (isNaN(targhigh)){ targhigh = high;}
    	if (isNaN(stplhigh)){ stplhigh = high;}
    	if (isNaN(targlow)){ targlow = low;}
    	if (isNaN(stpllow)){ stpllow = low;}
    	var domMin = d3.min([low, high, stplhigh, stpllow, targhigh, targlow],function (d) { return d; });
    	var domMax = d3.max([low, high, stplhigh, stpllow, targhigh, targlow],function (d) { return d; });
    	y.domain([domMin,domMax]);
	}

    function brushEnds() {
        var start = d3.min(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });
        var end = d3.max(data.slice.apply(data, x.zoomable().domain()), function (d) { return d.id; });

        var max = " & Form13.totalrecords - 2 & "
        var laststart = " & Form13.brushstart & "
        var lastend = " & Form13.brushend & "
        var pushend = " & Form13.pushend & "
        var lastsize = lastend - laststart;
        var size = end - start;
        if (end < max){
        window.external.GetBrushEnd(start + ',' + end);}
        else if (end == max && (lastsize == 0 || pushend < 2)) {
        window.external.GetBrushEnd(start + ',' + end);}

        " & brushret & " 

        if (firstscroll == 0) {    
        firstdate.datum([{value: x.domain()[d3.min(data, function (d) { return d.id; }) + 1]}]).call(timeTopAnnotation);}
        else {
        firstdate.datum([{value: x2.domain()[start + 1]}]).call(timeTopAnnotation);}
        lastdate.datum([{value: x2.domain()[end + 1]}]).call(timeTopAnnotation);
        var ifirst = srdata(start + 1).split('-'); 
        firstclose.datum([{value: ifirst[6]}]).call(ohlcAnnotation);
        var ilast = srdata(end + 1).split('-');
        lastclose.datum([{value: ilast[6]}]).call(ohlcRightAnnotation);
        if (end == max) {
        indicatorclose0.datum([{value: indicatorvalue0}]).call(ohlcRightAnnotation0);
        indicatorclose1.datum([{value: indicatorvalue1}]).call(ohlcRightAnnotation1);
        superindicatorclose.datum([{value: supervalue}]).call(SUPERRightAnnotation);}
        else if (end < max) {
        indicatorclose0.datum([{value: 1000}]).call(ohlcRightAnnotation0);
        indicatorclose1.datum([{value: 1000}]).call(ohlcRightAnnotation1);
        superindicatorclose.datum([{value: -1000}]).call(SUPERRightAnnotation);}

        " & supst & " 
    }

   " & coordtrendline & "

    function drag(d) {
        var srvalue = d.value;
        window.external.supres(srvalue);
    }

   function getsuplevel(d) {
    mysuplevel = d;
   }
    function sendsuplevel() {
   return mysuplevel;
   }  
   function getreslevel(d) {
    myreslevel = d;
   }
   function sendreslevel() {
   return myreslevel;
   } 

   function dragenter(d) {
        window.external.srdragenter(d.value);
    }

    function srdata(d) {
      " & Form13.fulljsondata & "
       return (data[d].Instant);
    }

    " & arrowenter & " 

   function trendenter(d) {
        coordsText.style('display', 'inline');
        dragText(d);
    }

    function dragText(d) {
        " & timeFormat & "
        trendtimeFormat = d3.timeFormat('%d-%b-%Y %H:%M.%S');
        window.external.GetTrendLineData(trendtimeFormat(d.start.date) + ',' + d.start.value + ',' + trendtimeFormat(d.end.date) + ',' + d.end.value);
        coordsText.text(
            'Start: [' + timeFormat(d.start.date) + ', ' + roundToTwo(d.start.value) +
            '] End: [' + timeFormat(d.end.date) + ', ' + roundToTwo(d.end.value) + ']'
        );
    }

    function zeroline(data) {
    
		var lineData = data.map(function (point, index, arr) {
		var next = arr[index + 1],
			prev = arr[index - 1];
		return {
			x: point.date,
			y: point.franklin,
			x1: point.date,
			y1: point.zero,
			x2: (next) ? next.date : prev.date,
			y2: (next) ? next.zero : prev.zero
		};
		});

		svg.selectAll('line#zeroline').remove();

		var lines = svg.selectAll('null')
			.data(lineData)
			.enter()
			.append('line')
			.attr('x1', function(d) { return x(d.x1); })
			.attr('y1', function(d) { return y1(d.y1); })
			.attr('x2', function(d) { return x(d.x2); })
			.attr('y2', function(d) { return y1(d.y2); })
			.attr('class', 'line')
			.attr('id','zeroline')
			.attr('clip-path', 'url(#clip1)')
			.attr('stroke-width', '2px')
			.attr('stroke', function (d) {
				return ( d.y < d.y1 ? 'red' : 'green');
			});
    }


	function momentumarrows(data) {
        var nar = 0;
		var arrow = techan.svg.arrow().height(15).width(15);				  
		svg.selectAll('path#arrow').remove(); 
		svg.selectAll('path.arrow')
			.data(data.slice.apply(data, x.zoomable().domain()))
			.enter()
			.append('path')
			.attr('id', 'arrow')
			.attr('d', arrow)
			.attr('class', function(d) {return ( d.zeroup == 1 ? 'up' : 'down')})
			.attr('transform', function(d) {
				if (d.zeroup == 1){nar = nar+1;
				return 'translate(' + x(d.date) + ', ' + y1(d.zero) + ') rotate(' + 0 + ')';
				}
				if (d.zeroup == 2){nar = nar+1;
				return 'translate(' + x(d.date) + ', ' + y1(d.zero) + ') rotate(' + 180 + ')';
				}
				if (d.zeroup == 0){
				return 'translate(' + -50 + ', ' + -150 + ') rotate(' + 180 + ')';
				}
			});
	}
   
    function getdata(date) {
              var options = { year: 'numeric', month: 'short', day: 'numeric' };
            " & Form13.fulljsondata & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                return (date + ' Open: ' + data[i].Open + ', High: ' + data[i].High + ', Low: ' + data[i].Low + ', Close: ' + data[i].Close + ', Vol: ' + data[i].Volume);
              }
            }
          }

    function getdata0(date) {

            " & Form13.fulljsondata & srdatadef0 & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                " & getdata0 & "
              }
            }
          }
            
    function getdata1(date) {

            " & Form13.fulljsondata & srdatadef1 & "
    
            for (var i = 0; i < data.length; i++) {
              if (data[i].Date.valueOf() == date.valueOf()) {
                " & getdata1 & "
              }
            }
          }
"
            End If

            ' Reached for any key not matched above, including keys that differ only in letter
            ' case.
            Return Nothing

    End Function
End Module
