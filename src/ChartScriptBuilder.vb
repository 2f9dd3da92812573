''' <summary>
''' Generates the D3 JavaScript fragments that draw and scroll a stock chart inside Form13's
''' WebBrowser2, and returns the fragment chosen by the mycode key. Each call first works out a
''' visible window of record indices (startvalue to endvalue) from Form13's brush positions, record
''' count, scroll bar and scroll option. It then splices that window, the symbol, colours, the
''' latest indicator values and prebuilt trade and support script from Form13 into the matching
''' template. The returned script uses svg, focus, context, brush, x, draw and the axis objects
''' without declaring them, so it must run in a page that already defines them. The module-level
''' message field carries a warning from the scrollcandlecode branch into the text of later scripts.
''' </summary>
Module ChartScriptBuilder
    ''' <summary>
    ''' Warning text shown in an SVG label that fades out after its transitions. It is set by the
    ''' scrollcandlecode branch and kept between calls because it lives at module level.
    ''' </summary>
    Public message As String = ""
    ''' <summary>
    ''' Returns the script for "candlecode", "zoomcode", "scrollcandlecode", "oneindicatorcode" or
    ''' "twoindicatorcode" by assigning to the function name and leaving at once; any other key
    ''' leaves the result as Nothing. With no declared return type the result is Object. It reads
    ''' many Form13 fields and may change Form13.baddata and message.
    ''' </summary>
    Function callstring(ByVal mycode As String)
        ' Window bounds as record indices, held as strings because they are spliced into
        ' JavaScript such as x.domain()[...]. Arithmetic on them goes through CDbl and is
        ' converted back implicitly.
        Dim startvalue, endvalue As String
        Dim ystart As Integer = 15
        Dim movestart As Integer
        ' The symbol label at the top left sits at y 15 by default and is moved down to 25 when
        ' the browser is under 630 pixels wide.
        If Form13.WebBrowser2.Width < 630 Then
            ystart = 25
        End If
        ' movestart is the width, in records, of the window that ends at endvalue. It is 180
        ' unless a previous brush width replaces it.
        movestart = 180
        ' When a brush end is stored and switch is 0, the window keeps the previous brush width:
        ' brushstart 200 and brushend 300 give movestart 100. VB's And evaluates both operands.
        If Form13.brushend > 0 And Form13.switch = 0 Then
            movestart = Form13.brushend - Form13.brushstart
        End If
        ' Keeps the window smaller than the data: with totalrecords 100 the default 180 exceeds
        ' 60, so movestart becomes 50. The product is a Double rounded into the Integer movestart,
        ' so 101 records give 50.5, which becomes 50 under banker's rounding.
        If movestart > Form13.totalrecords - 40 Then movestart = Form13.totalrecords * 0.5
        ' Each option fixes both bounds. Values other than these four leave startvalue and
        ' endvalue unset.
        Select Case Form13.scrolloption
            ' With totalrecords 500 and movestart 100, the window runs from 399 to the last index,
            ' 499.
            Case "end"
                endvalue = CStr(Form13.totalrecords - 1)
                startvalue = CDbl(endvalue) - movestart
            ' Starts at record 0 and ends at the scroll bar position.
            Case "beginning"
                startvalue = CStr(0)
                endvalue = CStr(Form13.HScrollBar1.Value)
            ' The scroll bar may run past the record count, and the overshoot is reflected back
            ' from the end. Value 520 with 500 records gives endvalue 480 and, with movestart 100,
            ' startvalue 380. A start below 1 is pinned to 0.
            Case "next"
                endvalue = CStr(Form13.HScrollBar1.Value)
                If Form13.HScrollBar1.Value > Form13.totalrecords Then
                    endvalue = CStr(Form13.totalrecords - (Form13.HScrollBar1.Value - Form13.totalrecords))
                End If
                startvalue = CDbl(endvalue) - movestart
                If CDbl(startvalue) < 1 Then
                    startvalue = CStr(0)
                End If
            ' Divides the window width by pushend before anchoring at the last record: movestart
            ' 100 and pushend 2 give 50, so the window is 449 to 499. The quotient is rounded back
            ' into the Integer movestart.
            Case "last"
                movestart = movestart / Form13.pushend
                endvalue = CStr(Form13.totalrecords - 1)
                startvalue = CDbl(endvalue) - movestart
        End Select
        ' Initial candlestick view: volume and candlestick groups bound to data, four price axes,
        ' a volume axis, a right-hand price annotation at Form13.finalclose, a crosshair, and the
        ' symbol at x 5 and y ystart. This branch uses none of the window bounds computed above.
        If mycode = "candlecode" Then
            ' finalclose and plotsymbol are pasted straight into the JavaScript. finalclose must
            ' therefore format as a JS number, and plotsymbol must not contain a single quote.
            callstring = "       svg.append('g').datum(data).attr('class', 'volume').call(volume);
        
        svg.append('g').datum(data).attr('class', 'candlestick').call(candlestick);

        svg.append('g').attr('class', 'x axis').call(xTopAxis);

        svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height + ')').call(xAxis);

        svg.append('g').attr('class', 'y axis').call(yAxis);

        svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(yRightAxis);
                
    	svg.append('g').attr('class', 'volume axis').call(volumeAxis);

        //svg.append('g').attr('class', 'y annotation left').datum([{value: 74}, {value: 67.5}, {value: 58}, {value:40}]).call(ohlcAnnotation);

        //svg.append('g').attr('class', 'x annotation bottom').datum([{value: x.domain()[30]}]).call(timeAnnotation);

        svg.append('g').attr('class', 'y annotation right').datum([{value: " + Form13.finalclose + "}]).call(ohlcRightAnnotation);

        //svg.append('g').attr('class', 'x annotation top').datum([{value: x.domain()[80]}]).call(timeTopAnnotation);

        svg.append('g').attr('class', 'crosshair').datum({ x: x.domain()[80], y: 67.5 }).call(crosshair).each(function(d) { move(d); }); // Display the current data

        svg.append('text').attr('x', 5).attr('y', " & ystart & ").text('" & Form13.plotsymbol & "');
"
            Exit Function
        ElseIf mycode = "zoomcode" Then
            ' Rebinds data to the existing candlestick group and adds a clipped volume group plus
            ' the volume, top and right axes. It then redraws and keeps a clamped copy of the
            ' zoomable x scale in zoomableInit.
            callstring = "
        svg.select('g.candlestick').datum(data);
        svg.append('g').datum(data).attr('class', 'volume').attr('clip-path', 'url(#clip)').call(volume);
        svg.append('g').attr('class', 'volume axis').call(volumeAxis);
        var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);
        var yrscale = svg.append('g')
                .attr('class', 'y axis')
                .attr('transform', 'translate(' + width + ',0)')
                .call(yRightAxis);   
 
        draw();       
        zoomableInit = x.zoomable().clamp(true).copy();
"
            Exit Function
        ElseIf mycode = "scrollcandlecode" Then
            Dim startdate As Integer = endvalue - CInt(movestart / 2)
            If startdate < 0 Then
                startdate = 1
            End If
            ' Position of the fading message text: a third of the browser width less 100, and a
            ' third of its height below its top edge. For example, a width of 900 gives x 200.
            Dim twoxposition = Form13.WebBrowser2.Width / 3 - 100
            Dim twoyposition = Form13.WebBrowser2.Top + (Form13.WebBrowser2.Height / 3)
            ' The warning is set only when ichart.countlist(0) is under 90 and baddata is 2.
            ' Because message is a module field, the same text also goes into scripts built later
            ' by the indicator branches.
            If ichart.countlist(0) < 90 And Form13.baddata = 2 Then
                message = "Not enough data to plot technical charts!"
            End If
            ' Cleared on every scroll-chart build, so the warning test succeeds again only after
            ' baddata is set back to 2.
            Form13.baddata = 0
            ' Builds the scrolling chart: axes, empty named groups and paths for each overlay,
            ' Form13.tradedata spliced in as raw script, the lower area line in x2color, the
            ' symbol labels and the fading message. The brush block reuses the stored brush only
            ' when brushend is above 0, firstscroll is 0 and pushend is under 2. With trecords 499
            ' (totalrecords less 1, computed before concatenation), a bend of 490 snaps to 499
            ' because it passes 0.97×499. A stored start of 495 then leaves a 4-bar span, so it
            ' widens to 499 − 164 = 335. Otherwise the brush spans startvalue to endvalue.
            callstring = "         
           var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);

           var yrscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(yRightAxis);   

           var ylscale = svg.append('g').attr('class', 'y axis').call(yAxis); 

        var mysuplevel = 0;
        var myreslevel = 0;

        var lastclose = svg.append('g').attr('class', 'y annotation right');
        var firstclose = svg.append('g').attr('class', 'y annotation left');

        var lastdate = svg.append('g').attr('class', 'x annotation top');
        var firstdate = svg.append('g').attr('class', 'x annotation top');

        var superindicatorclose = svg.append('g').attr('class', 'y annotation right');
        var supervalue = -9400;

        svg.append('g').attr('class', 'close');

        svg.append('g').attr('class', 'ohlc');

        svg.append('g').attr('class', 'ichimoku');

        svg.append('g').attr('class', 'bollinger'); 

        svg.append('g').attr('class', 'atrtrailingstop');

        svg.append('g').attr('class', 'heikinashi');

        svg.append('g').attr('class', 'supstances').attr('clip-path', 'url(#substanceclip)');

        svg.append('g').attr('class', 'trendlines').attr('clip-path', 'url(#clip)');

        " & Form13.tradedata & "
                       
        svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height2 + ')').call(xAxis2);

        svg.append('g').attr('class', 'tradearrow').attr('clip-path', 'url(#clip)');
        
        svg.append('g').attr('class', 'y axis').call(yAxis2);
        
        svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(y2RightAxis);
                
        var vscale = svg.append('g').attr('class', 'volume axis');
       
    	svg.append('path').attr('class', 'line').attr('d', valueline(data)).style('fill', '" & Form13.x2color & "');

        var nxtline =  svg.append('path').attr('class', 'flatline');

        var stpline =  svg.append('path').attr('class', 'stoploss');

        var tgtline =  svg.append('path').attr('class', 'target');

        var emaline1 =  svg.append('path').attr('class', 'ema1');

        var emaline2 =  svg.append('path').attr('class', 'ema2');
    
        svg.append('text').attr('x', 5).attr('y', " & ystart & ").text('" & Form13.plotsymbol & "');

        svg.append('text').text('" & Form13.plotsymbol & "').attr('y',height/2).attr('x',width * 0.5).attr('class', 'name').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle');

        svg.append('text').style('font-size','16px').attr('x', " & twoxposition & " ).attr('y', " & twoyposition & " ).transition().duration(7000).text('" & message & "').style('font-size','16px').transition().duration(2000).text('');

        focus.select('g.candlestick').datum(data);
        focus.select('g.volume').datum(data);
    
        //context.append('g').attr('class', 'brush').call(brush).call(brush.move, [parseDate('" & startvalue & "'), parseDate('" & endvalue & "')].map(x)); 
        //context.append('g').attr('class', 'brush').call(brush).call(brush.move, [x.domain()[" & startvalue & "], x.domain()[" & endvalue & "]].map(x));

       var mybrush = context.append('g').attr('class', 'brush').call(brush); 
       var bstart = " & Form13.brushstart & "
       var bend = " & Form13.brushend & "
       var trecords = " & Form13.totalrecords - 1 & "
       var uneven = '" & Form13.unevenbars & "'
       var firstscroll = " & Form13.firstscroll & "
       var pushend = " & Form13.pushend & "
       if (bend > 0 && firstscroll == 0 && pushend < 2) {
          if (bend > 0.97*trecords){bend = trecords;}  
          if (uneven == 1){bend = trecords; bstart = bend - parseInt(trecords * 0.33);}  
          if (bend - bstart < 10){bstart = bend - parseInt(trecords * 0.33);}  
          mybrush.call(brush.move, [x.domain()[bstart], x.domain()[bend]].map(x));}
       else {
       mybrush.call(brush.move, [x.domain()[" & startvalue & "], x.domain()[" & endvalue & "]].map(x));}
        
        x.zoomable().domain(x.zoomable().domain());
        draw();  
"
            Exit Function
        ElseIf mycode = "oneindicatorcode" Then
            Dim startdate As Integer = endvalue - CInt(movestart / 2)
            If startdate < 0 Then
                startdate = 1
            End If
            Dim twoxposition = Form13.WebBrowser2.Width / 3 - 100
            Dim twoyposition = Form13.WebBrowser2.Top + (Form13.WebBrowser2.Height / 3)
            ' Pens for the indicator's two lines. chartcolor 1 switches only the first to white;
            ' the second stays red.
            Dim indicatorpenchart1 = "blue"
            Dim indicatorpenchart2 = "red"
            If Form13.chartcolor = 1 Then
                indicatorpenchart1 = "white"
                indicatorpenchart2 = "red"
            End If
            ' Picks the annotation value and label for Form13.indicator1, indexing the 1-based
            ' option into the 0-based indicators list (option 2 reads indicators(1)). Option 4
            ' takes its label from customindicatorname instead. Options 5 and 10 use the fixed
            ' literal "1000" rather than a computed final value.
            Dim indicatorvalue, indicatorname As String
            If Form13.indicator1 = 1 Then
                indicatorvalue = Form13.finalfranklin
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 2 Then
                indicatorvalue = Form13.finalrsi
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 3 Then
                indicatorvalue = Form13.finalfast
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 4 Then
                indicatorvalue = Form13.finalcustom1
                indicatorname = Form13.customindicatorname
            ElseIf Form13.indicator1 = 5 Then
                indicatorvalue = "1000"
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 7 Then
                indicatorvalue = Form13.finalmacd
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 8 Then
                indicatorvalue = Form13.finalaroon
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 9 Then
                indicatorvalue = Form13.finalmfi
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 10 Then
                indicatorvalue = "1000"
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 12 Then
                indicatorvalue = Form13.finalroc
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 13 Then
                indicatorvalue = Form13.finalcmf
                indicatorname = Form13.indicators(Form13.indicator1 - 1)
            End If
            ' One-indicator layout. It adds a second pair of y axes (yAxis1, y1RightAxis), an
            ' annotation holding indicatorvalue, two indicator paths clipped by clip1 in the
            ' chosen pens, the indicator groups, Form13.supportdata and tradedata as raw script, a
            ' date bisector, and the indicator name at height+35. indicatorvalue is inserted
            ' unquoted, so it must already read as a JS number. Brush placement follows the same
            ' rules as the scroll chart.
            callstring = "         
   var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);

   var yrscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(yRightAxis);   

   var ylscale = svg.append('g').attr('class', 'y axis').call(yAxis); 

   var y1rscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(y1RightAxis);   

   var y1lscale = svg.append('g').attr('class', 'y axis').call(yAxis1); 

   var mysuplevel = 0;
   var myreslevel = 0;

   var lastclose = svg.append('g').attr('class', 'y annotation right');
   var firstclose = svg.append('g').attr('class', 'y annotation left');

   var indicatorclose1 = svg.append('g').attr('class', 'y annotation right');
   var indicatorvalue = " & indicatorvalue & ";

   var superindicatorclose = svg.append('g').attr('class', 'y annotation right');
   var supervalue = -9400;

   var lastdate = svg.append('g').attr('class', 'x annotation top');
   var firstdate = svg.append('g').attr('class', 'x annotation top');

   var nxtline =  svg.append('path').attr('class', 'flatline');

   var stpline =  svg.append('path').attr('class', 'stoploss');

   var tgtline =  svg.append('path').attr('class', 'target');
               
   var emaline1 =  svg.append('path').attr('class', 'ema1');

   var emaline2 =  svg.append('path').attr('class', 'ema2');
    
   var indicator =  svg.append('path').attr('class', 'line').attr('clip-path', 'url(#clip1)').style('stroke', '" & indicatorpenchart1 & "');

   var indicator1 =  svg.append('path').attr('class', 'line').attr('clip-path', 'url(#clip1)').style('stroke', '" & indicatorpenchart2 & "');

   svg.append('g').attr('class', 'close');

   svg.append('g').attr('class', 'ohlc');

   svg.append('g').attr('class', 'williams');

   svg.append('g').attr('class', 'adx');

   svg.append('g').attr('class', 'rsi');

   svg.append('g').attr('class', 'macd');

   svg.append('g').attr('class', 'ichimoku');

   svg.append('g').attr('class', 'bollinger'); 

   svg.append('g').attr('class', 'atr');

   svg.append('g').attr('class', 'atrtrailingstop');

   svg.append('g').attr('class', 'heikinashi');

   svg.append('g').attr('class', 'trendlines').attr('clip-path', 'url(#clip)');

   svg.append('g').attr('class', 'supstances').attr('clip-path', 'url(#substanceclip)');

   " & Form13.supportdata & "

   " & Form13.tradedata & "

   const bisectDate = d3.bisector(function(d) { return d.date; }).left; 

   svg.append('g').attr('class', 'tradearrow').attr('clip-path', 'url(#clip)');
                       
   svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height2 + ')').call(xAxis2);      
  
   svg.append('g').attr('class', 'y axis').call(yAxis2);
  
   svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(y2RightAxis);
                
   var vscale = svg.append('g').attr('class', 'volume axis');
       
   svg.append('path').attr('class', 'line').attr('d', valueline(data)).style('fill', '" & Form13.x2color & "');

   svg.append('text').attr('x', 5).attr('y', " & ystart & ").text('" & Form13.plotsymbol & "');

   svg.append('text').text('" & Form13.plotsymbol & "').attr('y',height/2).attr('x',width * 0.5).attr('class', 'name').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle');

   svg.append('text').style('font-size','16px').attr('x', " & twoxposition & " ).attr('y', " & twoyposition & " ).transition().duration(7000).text('" & message & "').style('font-size','16px').transition().duration(2000).text('');

   svg.append('text').attr('x', 5).attr('y', height+35).text('" & indicatorname & "');
    
   focus.select('g.candlestick').datum(data);

   focus.select('g.volume').datum(data);

   var mybrush = context.append('g').attr('class', 'brush').call(brush); 
   var bstart = " & Form13.brushstart & "
   var bend = " & Form13.brushend & "
   var trecords = " & Form13.totalrecords - 1 & "
   var uneven = '" & Form13.unevenbars & "'
   var firstscroll = " & Form13.firstscroll & "
   var pushend = " & Form13.pushend & "
   if (bend > 0 && firstscroll == 0 && pushend < 2) {
      if (bend > 0.97*trecords){bend = trecords;}  
      if (uneven == 1){bend = trecords; bstart = bend - parseInt(trecords * 0.33);}  
      if (bend - bstart < 10){bstart = bend - parseInt(trecords * 0.33);}  
      mybrush.call(brush.move, [x.domain()[bstart], x.domain()[bend]].map(x));}
   else {
   mybrush.call(brush.move, [x.domain()[" & startvalue & "], x.domain()[" & endvalue & "]].map(x));}

   x.zoomable().domain(x.zoomable().domain());
   
   draw();  
"
            Exit Function
        ElseIf mycode = "twoindicatorcode" Then
            Dim startdate As Integer = endvalue - CInt(movestart / 2)
            If startdate < 0 Then
                startdate = 1
            End If
            Dim twoxposition = Form13.WebBrowser2.Width / 3 - 100
            Dim twoyposition = Form13.WebBrowser2.Top + (Form13.WebBrowser2.Height / 3)
            ' The indicator1 and indicator11 paths (clip1) use these pens. The indicator0 and
            ' indicator01 paths (clip0) use fixed hex colours written into the script.
            Dim indicatorpenchart1 = "blue"
            Dim indicatorpenchart2 = "red"
            If Form13.chartcolor = 1 Then
                indicatorpenchart1 = "white"
                indicatorpenchart2 = "red"
            End If
            ' One selection per pane, built the same way as in the single-indicator case. Here
            ' option 10 uses the literal "100000" instead of "1000".
            Dim indicatorvalue0, indicatorname0 As String
            Dim indicatorvalue1, indicatorname1 As String
            If Form13.indicator1 = 1 Then
                indicatorvalue0 = Form13.finalfranklin
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 2 Then
                indicatorvalue0 = Form13.finalrsi
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 3 Then
                indicatorvalue0 = Form13.finalfast
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 4 Then
                indicatorvalue0 = Form13.finalcustom1
                indicatorname0 = Form13.customindicatorname
            ElseIf Form13.indicator1 = 5 Then
                indicatorvalue0 = "1000"
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 7 Then
                indicatorvalue0 = Form13.finalmacd
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 8 Then
                indicatorvalue0 = Form13.finalaroon
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 9 Then
                indicatorvalue0 = Form13.finalmfi
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 10 Then
                indicatorvalue0 = "100000"
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 12 Then
                indicatorvalue0 = Form13.finalroc
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            ElseIf Form13.indicator1 = 13 Then
                indicatorvalue0 = Form13.finalcmf
                indicatorname0 = Form13.indicators(Form13.indicator1 - 1)
            End If
            ' The same mapping applied to Form13.indicator2, with its own 1-based index into
            ' indicators.
            If Form13.indicator2 = 1 Then
                indicatorvalue1 = Form13.finalfranklin
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 2 Then
                indicatorvalue1 = Form13.finalrsi
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 3 Then
                indicatorvalue1 = Form13.finalfast
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 4 Then
                indicatorvalue1 = Form13.finalcustom1
                indicatorname1 = Form13.customindicatorname
            ElseIf Form13.indicator2 = 5 Then
                indicatorvalue1 = "1000"
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 7 Then
                indicatorvalue1 = Form13.finalmacd
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 8 Then
                indicatorvalue1 = Form13.finalaroon
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 9 Then
                indicatorvalue1 = Form13.finalmfi
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 10 Then
                indicatorvalue1 = "100000"
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 12 Then
                indicatorvalue1 = Form13.finalroc
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            ElseIf Form13.indicator2 = 13 Then
                indicatorvalue1 = Form13.finalcmf
                indicatorname1 = Form13.indicators(Form13.indicator2 - 1)
            End If
            ' Two-indicator layout. It adds a third axis set (xaxis0, yAxis0, y0RightAxis) at
            ' height0 and four clipped indicator paths. The script variable indicatorvalue0
            ' receives indicator2's value and indicatorvalue1 receives indicator1's. Indicator2's
            ' name is printed at height+35 and indicator1's at height0+35, so a change to either
            ' side must keep these pairings matched with the page's drawing code. Brush placement
            ' follows the same rules as the other scroll scripts.
            callstring = "         
   var xtscale = svg.append('g').attr('class', 'x axis').call(xTopAxis);

   var yrscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(yRightAxis);   

   var ylscale = svg.append('g').attr('class', 'y axis').call(yAxis); 

   var y1rscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(y1RightAxis);   

   var y1lscale = svg.append('g').attr('class', 'y axis').call(yAxis1); 

   var mysuplevel = 0;
   var myreslevel = 0;

   var xaxis0 = svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height0 + ')');

   var y0rscale = svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(y0RightAxis);   

   var y0lscale = svg.append('g').attr('class', 'y axis').call(yAxis0); 

   var lastclose = svg.append('g').attr('class', 'y annotation right');
   var firstclose = svg.append('g').attr('class', 'y annotation left');

   var indicatorclose0 = svg.append('g').attr('class', 'y annotation right');
   var indicatorclose1 = svg.append('g').attr('class', 'y annotation right');
   var indicatorvalue0 = " & indicatorvalue1 & ";
   var indicatorvalue1 = " & indicatorvalue0 & ";

   var superindicatorclose = svg.append('g').attr('class', 'y annotation right');
   var supervalue = -9400;

   var lastdate = svg.append('g').attr('class', 'x annotation top');
   var firstdate = svg.append('g').attr('class', 'x annotation top');

   var nxtline =  svg.append('path').attr('class', 'flatline');

   var stpline =  svg.append('path').attr('class', 'stoploss');

   var tgtline =  svg.append('path').attr('class', 'target');
                
   var emaline1 =  svg.append('path').attr('class', 'ema1');

   var emaline2 =  svg.append('path').attr('class', 'ema2');
    
   var indicator1 =  svg.append('path').attr('class', 'line').attr('clip-path', 'url(#clip1)').style('stroke', '" & indicatorpenchart1 & "');

   var indicator11 =  svg.append('path').attr('class', 'line').attr('clip-path', 'url(#clip1)').style('stroke', '" & indicatorpenchart2 & "');

   var indicator0 =  svg.append('path').attr('class', 'line').attr('clip-path', 'url(#clip0)').style('stroke', '#006600');

   var indicator01 =  svg.append('path').attr('class', 'line').attr('clip-path', 'url(#clip0)').style('stroke', '#DDD80E');

   svg.append('g').attr('class', 'close');

   svg.append('g').attr('class', 'ohlc');

   svg.append('g').attr('class', 'williams');

   svg.append('g').attr('class', 'adx');

   svg.append('g').attr('class', 'rsi');

   svg.append('g').attr('class', 'macd');

   svg.append('g').attr('class', 'ichimoku');

   svg.append('g').attr('class', 'bollinger'); 

   svg.append('g').attr('class', 'atr'); 

   svg.append('g').attr('class', 'atrtrailingstop');

   svg.append('g').attr('class', 'heikinashi');

   svg.append('g').attr('class', 'supstances').attr('clip-path', 'url(#substanceclip)');

   svg.append('g').attr('class', 'trendlines').attr('clip-path', 'url(#clip)');

   " & Form13.supportdata & "

   " & Form13.tradedata & "

   const bisectDate = d3.bisector(function(d) { return d.date; }).left; 

   svg.append('g').attr('class', 'tradearrow').attr('clip-path', 'url(#clip)');
                       
   svg.append('g').attr('class', 'x axis').attr('transform', 'translate(0,' + height2 + ')').call(xAxis2);      
  
   svg.append('g').attr('class', 'y axis').call(yAxis2);
  
   svg.append('g').attr('class', 'y axis').attr('transform', 'translate(' + width + ',0)').call(y2RightAxis);
                
   var vscale = svg.append('g').attr('class', 'volume axis');
       
   svg.append('path').attr('class', 'line').attr('d', valueline(data)).style('fill', '" & Form13.x2color & "');

   svg.append('text').attr('x', 5).attr('y', " & ystart & ").text('" & Form13.plotsymbol & "');

   svg.append('text').text('" & Form13.plotsymbol & "').attr('y',height/2).attr('x',width * 0.5).attr('class', 'name').attr('alignment-baseline', 'middle').attr('text-anchor', 'middle');

   svg.append('text').style('font-size','16px').attr('x', " & twoxposition & " ).attr('y', " & twoyposition & " ).transition().duration(7000).text('" & message & "').style('font-size','16px').transition().duration(2000).text('');

   svg.append('text').attr('x', 5).attr('y', height+35).text('" & indicatorname1 & "');

   svg.append('text').attr('x', 5).attr('y', height0+35).text('" & indicatorname0 & "');
    
   focus.select('g.candlestick').datum(data);

   focus.select('g.volume').datum(data);
    
   var mybrush = context.append('g').attr('class', 'brush').call(brush); 
   var bstart = " & Form13.brushstart & "
   var bend = " & Form13.brushend & "
   var trecords = " & Form13.totalrecords - 1 & "
   var uneven = '" & Form13.unevenbars & "'
   var firstscroll = " & Form13.firstscroll & "
   var pushend = " & Form13.pushend & "
   if (bend > 0 && firstscroll == 0 && pushend < 2) {
      if (bend > 0.97*trecords){bend = trecords;}  
      if (uneven == 1){bend = trecords; bstart = bend - parseInt(trecords * 0.33);}  
      if (bend - bstart < 10){bstart = bend - parseInt(trecords * 0.33);}  
      mybrush.call(brush.move, [x.domain()[bstart], x.domain()[bend]].map(x));}
   else {
   mybrush.call(brush.move, [x.domain()[" & startvalue & "], x.domain()[" & endvalue & "]].map(x));}
      
   x.zoomable().domain(x.zoomable().domain());
   
   draw();  
"
            Exit Function
        End If
    End Function
End Module
