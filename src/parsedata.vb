''' <summary>
''' Returns JavaScript text that a chart page runs to turn its loaded rows into numeric OHLC records
''' and set the scale domains for techan and d3. The code passed in chooses the template: a plain
''' candlestick set, a scrolling set that adds a second x and y scale and an Ichimoku pre-roll, or
''' an indicator set that maps many extra columns. Form13.totalrecords is spliced into each template
''' as the row limit.
''' </summary>
Module parsedata
    Public Function getdata(ByVal mycode As String)
        ' String.Equals is ordinal and case-sensitive, so "CandleCode" matches no branch and the
        ' function falls through the empty Else, returning Nothing.
        If String.Equals(mycode, "candlecode") Or String.Equals(mycode, "zoomcode") Then
            ' The snippet expects the page to have declared candlestick, parseDate, data, x, y and
            ' yVolume. Because slice runs before sort, the limit keeps the first rows in source
            ' order, not the earliest dates. A unary plus turns each field into a number, giving
            ' NaN for a missing column.
            Return "
                    var accessor = candlestick.accessor();

                    data = data.slice(0, " & Form13.totalrecords & ").map(function(d) {
                        return {
                            date: parseDate(d.Date),
                            open: +d.Open,
                            high: +d.High,
                            low: +d.Low,
                            close: +d.Close,
                            volume: +d.Volume
                        };
                    }).sort(function(a, b) { return d3.ascending(accessor.d(a), accessor.d(b)); });

                    x.domain(data.map(accessor.d));
                    y.domain(techan.scale.plot.ohlc(data, accessor).domain());
                    yVolume.domain(techan.scale.plot.volume(data).domain());
            "
        ElseIf String.Equals(mycode, "scrollcandlecode") Then
            ' Besides the base fields it reads ID, Instant, Next, Stpl, Target and the two Ema and
            ' Sma columns. x2 mirrors x, and y2 spans the lowest to highest close, since Math.max
            ' of one value is that value.
            Return "
                    var accessor = candlestick.accessor();

                    data = data.slice(0, " & Form13.totalrecords & ").map(function(d) {
                        return {
                            id: +d.ID,
                            instant: +d.Instant,
                            date: parseDate(d.Date),
                            open: +d.Open,
                            high: +d.High,
                            low: +d.Low,
                            close: +d.Close,
                            volume: +d.Volume,
                            next: +d.Next,
                            stpl: +d.Stpl,  
                            tgt: +d.Target,
                            ema1: +d.Ema1,
                            ema2: +d.Ema2,
                            sma1: +d.Sma1,
                            sma2: +d.Sma2
                        };
                    }).sort(function(a, b) { return d3.ascending(accessor.d(a), accessor.d(b)); });

	                x.domain(data.map(accessor.d));
                    x2.domain(x.domain());
                	y.domain(techan.scale.plot.ohlc(data, accessor).domain());
 
                	y2.domain([d3.min(data, function(d) {
                		return Math.max(d.close)}), d3.max(data, function(d) {
                		return Math.max(d.close); })]); 

                	yVolume.domain(techan.scale.plot.volume(data).domain());

     var ichimokuIndicator = techan.indicator.ichimoku();
     var indicatorPreRoll = ichimokuIndicator.kijunSen()+ichimokuIndicator.senkouSpanB();
"
        ElseIf String.Equals(mycode, "oneindicatorcode") Or String.Equals(mycode, "twoindicatorcode") Then
            ' The Ichimoku pre-roll, the sum of the indicator's kijunSen and senkouSpanB settings,
            ' is appended only when Form13.indicator0 is 6; otherwise an empty string is appended.
            Dim anindipre = ""
            If Form13.indicator0 = 6 Then
                anindipre = "
     var ichimokuIndicator = techan.indicator.ichimoku();
     var indicatorPreRoll = ichimokuIndicator.kijunSen()+ichimokuIndicator.senkouSpanB();
"
            End If
            ' Maps the widest field set, including the Franklin, Zero, Fast, Slow, Aroon, Mfi,
            ' Proc, Cmf and Custom columns; Proc lands in the roc property, so the page reads it
            ' as d.roc.
            Return "
                    var accessor = candlestick.accessor();

                    data = data.slice(0, " & Form13.totalrecords & ").map(function(d) {
                        return {
                            id: +d.ID,
                            instant: +d.Instant,
                            date: parseDate(d.Date),
                            open: +d.Open,
                            high: +d.High,
                            low: +d.Low,
                            close: +d.Close,
                            volume: +d.Volume,
                            franklin: +d.Franklin,
                            zero: +d.Zero,  
                            zeroup: +d.ZeroUp,
                            next: +d.Next,
                            fast: +d.Fast,  
                            slow: +d.Slow,
                            stpl: +d.Stpl,  
                            tgt: +d.Target,
                            aroon: +d.Aroon,
                            mfi: +d.Mfi,
                            roc: +d.Proc,
                            cmf: +d.Cmf,
                            ema1: +d.Ema1,
                            ema2: +d.Ema2,
                            sma1: +d.Sma1,
                            sma2: +d.Sma2,
                            custom1: +d.Custom1,
                            custom2: +d.Custom2
                        };
                    }).sort(function(a, b) { return d3.ascending(accessor.d(a), accessor.d(b)); });

   x.domain(data.map(accessor.d));
   x2.domain(x.domain());
   y.domain(techan.scale.plot.ohlc(data, accessor).domain());
                               
   y2.domain([d3.min(data, function(d) {
		return Math.max(d.close)}), d3.max(data, function(d) {
		return Math.max(d.close); })]); 

   yVolume.domain(techan.scale.plot.volume(data).domain());
            " & anindipre
        Else

        End If
    End Function
End Module
