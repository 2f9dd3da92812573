' Builds the HTML boilerplate and CSS text that wrap chart pages shown in Form13's WebBrowser2.
' The header and footer strings bracket a page whose content ends inside an open script element.
' mystyle returns a full stylesheet for either a candle chart page or a zoom page, and tabstyle
' returns only the tab-bar rules. Each stylesheet exists in two palettes, chosen by
' Form13.chartcolor: 0 gives the first, and any other value gives the #292929 dark one. The tab
' padding, crosshair cursor and tab menu offset are read from Form13 at call time and baked into
' the returned string, so a caller must request the style again after the browser is resized or
' those flags change.
Imports MetaLib
''' <summary>
''' Module members have one program-wide copy, and these three strings are public fields rather than
''' constants, so any code that reassigns them changes every page built afterward.
''' </summary>
Module styles
    ''' <summary>
    ''' Opening boilerplate for each page: an HTML5 doctype, a UTF-8 charset, X-UA-Compatible
    ''' IE=edge so the IE-based WebBrowser control renders in its newest document mode instead of a
    ''' legacy one, and a no-cache hint so a reloaded page is fetched fresh. It opens no head or
    ''' body element itself.
    ''' </summary>
    Public header As String = "<!DOCTYPE html><meta charset='utf-8'><meta http-equiv='X-UA-Compatible' content='IE=edge' /><meta http-equiv='cache-control' content='no-cache'>"
    ''' <summary>
    ''' Closes a page whose markup ended inside an open script element, in the order script, body,
    ''' html.
    ''' </summary>
    Public footer As String = "</script></body></html>"
    ''' <summary>
    ''' Same as footer but also closes one div between the script and body, for pages whose script
    ''' sits inside a wrapping div; using the wrong footer leaves a div open or closes one too many.
    ''' </summary>
    Public footer1 As String = "</script></div></body></html>"

    ''' <summary>
    ''' Returns a complete style block for the requested page kind: "candlecode" gives the chart
    ''' stylesheet and "zoomcode" the zoom stylesheet, each in the palette picked by
    ''' Form13.chartcolor. Any other value, including Nothing or a different casing such as
    ''' "CandleCode", matches neither branch, so the function reaches End Function without a Return
    ''' and hands the caller Nothing. With no As clause its result is typed Object.
    ''' </summary>
    Public Function mystyle(mycode As String)
        ' Only style1 splices this rule in; style2 carries its own fixed .crosshair rule with
        ' cursor: crosshair, so drawcurve changes the pointer only in the first palette.
        Dim crosscursor As String = ""
        ' Ends up as each tab's horizontal padding (padding: 0 Npx) in every stylesheet below; the
        ' If that follows always overwrites the initial "30".
        Dim tabheight As String = "30"
        ' A drawcurve of exactly 1 shows a crosshair pointer over the .crosshair element; any
        ' other value, 0 or 2 alike, falls back to the browser's auto cursor.
        If Form13.drawcurve = 1 Then
            crosscursor = ".crosshair {
        cursor: crosshair;
    }"
        Else
            crosscursor = ".crosshair {
        cursor: auto;
    }"
        End If
        ' A narrow browser pane gets narrower tabs so the tab row fits: a width of 849 yields
        ' padding 0 20px, and 850 or more yields 0 30px. tabstyle switches at 770 instead, so at a
        ' width of 800 mystyle gives 20px while tabstyle gives 30px.
        If Form13.WebBrowser2.Width < 850 Then
            ' The Integer literal is converted implicitly to the String "20" before it is
            ' concatenated into the CSS.
            tabheight = 20
        Else
            tabheight = 30
        End If
        ' String.Equals does an ordinal, case-sensitive match and returns False instead of
        ' throwing when mycode is Nothing, which is why those inputs fall through both branches.
        If String.Equals(mycode, "candlecode") Then
            ' Candle-chart stylesheet for chartcolor 0. It has no body background, black candle
            ' wicks, green up and red down candles, and rules for the indicator classes (williams,
            ' adx, rsi, macd, ichimoku, atr, bollinger, compare lines) plus the trendline, support
            ' and trade-arrow overlays. Rules of equal specificity resolve by order. For example,
            ' ".rsi path.middle, path.zero" first gives path.zero a 5,5 dash, and the later
            ' "path.zero" rule resets it to a solid #000000 line at half opacity. The bare "path"
            ' rule comes late but loses to any class selector, so candle colors survive it.
            Dim style1 As String = "<style>

    body {
        font: 10px sans-serif;
    }

    .legend {
      font-size: 16px;
      font-weight: bold;
      text-anchor: middle;
    }

    #crossline {
        stroke: #777777;
        stroke-dasharray: 1, 1;
    }

    path.up {
        stroke: none;
        fill: #008800;
    }

    path.down {
        stroke: none;
        fill: #FF0000;
    }  

    path.candle {
        stroke: #000000;
    }

    path.candle.body {
        stroke-width: 0;
    }

    path.candle.up {
        fill: #00AA00;
        stroke: #00AA00;
    }

    path.candle.down {
        fill: #FF0000;
        stroke: #FF0000;
    }

    path.volume {
        fill: #777777;
    }

    path.loader {
        fill: #4D4D4D;
        stroke: #4D4D4D;
    }

    .y.annotation {font: 12px sans-serif;}
    .x.annotation {font: 12px sans-serif;}
    .crosshair .axisannotation {font: 11px sans-serif;}

    .y.annotation.right {
	    font: 12px sans-serif;
    }

    .x.annotation {
	    font: 12px sans-serif;
    }

    .y.annotation.left path {
        fill: #FF9999;
        stroke: none; 
    }

    .y.annotation.right path {
       fill: #FF9999;
       stroke: none; 
    }

    .x.annotation path {
        fill: #DDD80E;
        stroke: none; 
    }

    " + crosscursor + " 

    .crosshair path.wire {
        stroke: #777777;
        stroke-dasharray: 1, 1;
    }

    .crosshair .axisannotation path {
        fill: #DDDDDD;
    }

	text.name {
	fill: grey;
	font-size: 25px;
	opacity: 0.23;
	}

    path { 
	stroke: steelblue;
	stroke-width: 2;
	fill: none;
    }

    .axis path,
    .crosshair path,
    .axisannotation path,
    .volume,
    .axis line {
	fill: none;
	stroke: grey;
	stroke-width: 1;
	shape-rendering: crispEdges;
    }

    .williams path {
        fill: none;
        stroke-width: 1;
    }

    .williams.up {
        stroke: #006600;
        stroke-width: 2;
    }

    .adx path {
        fill: none;
        stroke-width: 2;
    }

    .adx {
        stroke: #000000;
    }

    .adx path.adx {
        stroke: #000000;
    }

    .adx path.plusDi {
        stroke: #00ff00;
        stroke-width: 1;
    }

    .adx path.minusDi {
        stroke: #ff0000;
        stroke-width: 1;
    }

    .rsi path {
        fill: none;
        stroke-width: 2;
    }

    .rsi {
        stroke: #000000;
    }

    .rsi path.overbought, .rsi path.oversold {
        stroke: #FF9999;
        stroke-dasharray: 5, 5;
    }

    .rsi path.middle, path.zero {
        stroke: #BBBBBB;
        stroke-dasharray: 5, 5;
    }

    path.macd {
        stroke: #00ff00;
    }

    path.signal {
        stroke: #BF5FFF;
    }

    path.zero {
        stroke: #000000;
        stroke-dasharray: 0;
        stroke-opacity: 0.5;
    }

    path.difference {
        fill: #BBBBBB;
        opacity: 0.5;
    }

    .ichimoku path {
        fill: none;
        stroke-width: 0.8;
    }

    .ichimoku path {
        stroke: #000000;
    }

    .ichimoku path.chikouspan {
        stroke: #BF5FFF;
    }

    .ichimoku path.tenkansen {
        stroke: #0033FF;
    }

    .ichimoku path.kijunsen {
        stroke: #FBB117;
    }

    .ichimoku path.kumo {
        opacity: 0.1;
    }

    .ichimoku path.kumo.up {
        fill: #00AA00;
    }

    .ichimoku path.kumo.down {
        fill: #FF0000;
    }

    .ichimoku path.senkouspana {
        stroke: #006600;
    }

    .ichimoku path.senkouspanb {
        stroke: #FF0000;
    }

    .atr path {
        fill: none;
        stroke-width: 2;
        stroke: #000000;
    }

    .atrtrailingstop path {
        fill: none;
        stroke-width: 0.8;
        stroke: #000000;
    }

    .atrtrailingstop path.down {
        stroke: #AA0000;
    }

    .atrtrailingstop path.up {
        stroke: #007700;
    }

   .ema1 {
        stroke: #BF5111;
        stroke-width: 1.4;        
    }

    .ema2 {
        stroke: #BB00FF;
        stroke-width: 1.4;      
    }

   .flatline {
        stroke: #0000f0;
        stroke-width: 1.2;        
    }

    .stoploss {
        stroke: #AA0000;
        stroke-width: 0.8; 
        opacity: 0.8;     
    }

    .target {
        stroke: #007700;
        stroke-width: 0.8;      
        opacity: 0.8;
    }

    path.ohlc {
        stroke: #000000;
        stroke-width: 1;
    }

    path.ohlc.up {
        stroke: #00AA00;
    }

    path.ohlc.down {
        stroke: #FF0000;
    }

    .supstance path {
        stroke: blue;
        stroke-width: 0.8;
        stroke-dasharray: 2, 2;
    }

    .verticalline {
        stroke: grey;
        stroke-width: 0.8;
        stroke-dasharray: 2, 2;
    }

    .mouseover .supstance path {
        stroke-width: 1.5;
    }

    .dragging .axisannotation path {
        fill: blue;
    }
    
    .dragging .axisannotation text {
        fill: #fff;
    }

    .interaction path {
        pointer-events: all;
        cursor: ns-resize;
        stroke: blue;
        stroke-width: 1;
    }

    .axisannotation path {
        fill: #DDDDDD;
    }

    .trendline path {
        stroke: blue;
        stroke-width: 0.8;
    }

    .trendline circle {
        stroke-width: 0;
        display: none;
    }

    .mouseover .trendline path {
        stroke-width: 1;
    }

    .mouseover .trendline circle {
        stroke-width: 1;
        display: inline;
    }

    .dragging .trendline {
        stroke: darkblue;
    }

    .interaction path, .interaction circle {
        pointer-events: all;
    }

    .interaction .body {
        cursor: move;
    }

    .interaction .start, .interaction .end {
        cursor: nwse-resize;
    }

    path.tradearrow {
        stroke: none;
    }

    path.tradearrow.buy {
        fill: blue;
    }

    path.tradearrow.hold {
        stroke: #9900FF;
    }

    path.tradearrow.sell {
        fill: #6A0057;
    }

    .tradearrow path.highlight {
        fill: none;
        stroke-width: 2;
    }

    .tradearrow path.highlight.buy {
        stroke: blue;
    }

    .tradearrow path.highlight.hold {
        stroke: #9900FF;
    }

    .tradearrow path.highlight.sell {
        stroke: #6A0057;
    }

    .bollinger path {
        fill: none;
        stroke-width: 1;
    }

    .bollinger .upper {
        stroke: #006600;
        stroke-width: 1;
    }
    
    .bollinger .lower {
        stroke: #AA6600;
        stroke-width: 1;
    }
   .compareline1 {
        stroke: #BF5111;
        stroke-width: 1.4;     
        font-size: 16px;
        text-anchor: middle;  
    }

    .compareline2 {
        stroke: #BB00FF;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }
    
    .compareline3 {
        stroke: #006600;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }
    
    .compareline4 {
        stroke: #FF0000;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }
    
    .compareline5 {
        stroke: steelblue;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }



.tabrow {
  text-align: center;
  list-style: none;
  margin: 6px 0 20px;
  padding: 0;
  line-height: 17px;
  height: 37px;
  overflow: hidden;
  font-size: 12px;
  position: relative;
}

.tabrow li {
  border: 1px solid #364E6F;
  background: #7986CB;
  background: linear-gradient(top, #AED6F1 50%, #7986CB 100%);
  display: inline-block;
  position:relative;
  z-index: 0;
  border-bottom-left-radius: 6px;
  border-bottom-right-radius: 6px;
  box-shadow: 0 1px 3px rgba(0, 0, 0, 0.4), inset 0 0px 0 #FFF;
  text-shadow: 2 1px #154360;
  margin: 0 -5px;
  padding: 0 " + tabheight + "px;
}

.tabrow a {
  color: #fff;
  text-decoration: none;
}

.tabrow li.selected {
  background: #fff;
  color: #000000;
  z-index: 2;
  border-top-color: #fff;
}

.tabrow li.selected a {
  color: #000000;
}


.tabrow:before {
  position: absolute;
  /*content: '';*/
  width: 100%;
  top: 0;
  left: 0;
  border-top: 1px solid #364E6F;
  z-index: 1;
}

.tabrow li:before,
.tabrow li:after {
  border: 1px solid #2874A6;
  position: absolute;
  top: -1px;
  width: 6px;
  height: 6px;
  /*content: '';*/
}

.tabrow li:before {
  left: -7px;
  border-top-right-radius: 6px;
  border-width: 1px 1px 0px 0px;
  box-shadow: 2px 0px 0 #364E6F;
}

.tabrow li:after {
  right: -7px;
  border-top-left-radius: 6px;
  border-width: 1px 0px 0px 1px;
  box-shadow: -2px 0px 0 #364E6F;
}

.tabrow li.selected:before {
  box-shadow: 2px 0px 0 #FFF;
}

.tabrow li.selected:after {
  box-shadow: -2px 0px 0 #FFF;
}
    
</style>"
            ' Dark variant of the candle stylesheet, used for any nonzero chartcolor. It sets the
            ' body background to #292929 and fills all text white. It makes candle wicks, OHLC
            ' bars, support lines and trendlines white, and recolors annotations, trade arrows and
            ' indicators. Its .crosshair rule is fixed at cursor: crosshair instead of taking
            ' crosscursor. The selected tab uses the body color #292929 for its fill and top
            ' border so it merges with the page around it.
            Dim style2 As String = "<style>

    body {
        font: 10px sans-serif;
        //background-color: #333;
        background-color: #292929;
    }

    .legend {
      font-size: 16px;
      font-weight: bold;
      text-anchor: middle;
    }

    #crossline {
        stroke: #777777;
        stroke-dasharray: 1, 1;
    }

    path.up {
        stroke: none;
        fill: #008800;
    }

    path.down {
        stroke: none;
        fill: #FF0000;
    }  

    path.candle {
        stroke: #ffffff;
    }

    path.candle.body {
        stroke-width: 0;
    }

    path.candle.up {
        fill: #00AA00;
        stroke: #00AA00;
    }

    path.candle.down {
        fill: #FF0000;
        stroke: #FF0000;
    }

    path.volume {
        fill: #DDDDDD;
    }

    path.loader {
        fill: #DDDDDD;
        stroke: #DDDDDD;
    }

    .y.annotation {font: 12px sans-serif;}
    .x.annotation {font: 12px sans-serif;}
    .crosshair .axisannotation {font: 11px sans-serif;}

    .y.annotation.left path {
        fill: #6C3483;
        stroke: none; 
    }

    .y.annotation.right path {
        fill: #6C3483;
        stroke: none; 
    }

    .x.annotation path {
        fill: #006600;
        stroke: none; 
    }

    .crosshair {
        cursor: crosshair;
    }

    .crosshair path.wire {
        stroke: #777777;
        stroke-dasharray: 1, 1;
    }

    .crosshair .axisannotation path {
        fill: #777777;
        //fill: #17202A;
        stroke: #17202A;
    }

    text {
    //fill: #DDDDDD;
    fill: #ffffff;
    }

	text.name {
	fill: lightgrey;
	font-size: 25px;
	opacity: 0.2;
	}

    path { 
	stroke: steelblue;
	stroke-width: 2;
	fill: none;
    }

    .axis path,
    .crosshair path,
    .axisannotation path,
    .volume,
    .axis line {
	fill: none;
	stroke: grey;
	stroke-width: 1;
	shape-rendering: crispEdges;
    }

    .williams path {
        fill: none;
        stroke-width: 1;
    }

    .williams.up {
        stroke: #006600;
        stroke-width: 2;
    }

    .adx path {
        fill: none;
        stroke-width: 2;
    }

    .adx {
        stroke: #ffffff;
    }

    .adx path.adx {
        stroke: #ffffff;
    }

    .adx path.plusDi {
        stroke: #00ff00;
        stroke-width: 1;
    }

    .adx path.minusDi {
        stroke: #ff0000;
        stroke-width: 1;
    }

    .rsi path {
        fill: none;
        stroke-width: 2;
    }

    .rsi {
        stroke: #ffffff;
    }

    .rsi path.overbought, .rsi path.oversold {
        stroke: #FF9999;
        stroke-dasharray: 5, 5;
    }

    .rsi path.middle, path.zero {
        stroke: #BBBBBB;
        stroke-dasharray: 5, 5;
    }

    path.macd {
        stroke: #0085aa;
    }

    path.signal {
        stroke: #FF9999;
    }

    path.zero {
        stroke: #BBBBBB;
        stroke-dasharray: 0;
        stroke-opacity: 0.5;
    }

    path.difference {
        fill: #BBBBBB;
        opacity: 0.5;
    }	

    .ichimoku path {
        fill: none;
        stroke-width: 0.8;
    }

    .ichimoku path {
        stroke: #ffffff;
    }

    .ichimoku path.chikouspan {
        stroke: #BF5FFF;
    }

    .ichimoku path.tenkansen {
        stroke: #0033FF;
    }

    .ichimoku path.kijunsen {
        stroke: #FBB117;
    }

    .ichimoku path.kumo {
        opacity: 0.1;
    }

    .ichimoku path.kumo.up {
        fill: #00AA00;
    }

    .ichimoku path.kumo.down {
        fill: #FF0000;
    }

    .ichimoku path.senkouspana {
        stroke: #006600;
    }

    .ichimoku path.senkouspanb {
        stroke: #FF0000;
    }

    .atr path {
        fill: none;
        stroke-width: 2;
        stroke: #F4D03F;
    }

    .atrtrailingstop path {
        fill: none;
        stroke-width: 1;
        stroke: #ffffff;
    }

    .atrtrailingstop path.down {
        stroke: #F4D03F;
    }

    .atrtrailingstop path.up {
        stroke: #2ECC71;
    }

   .ema1 {
        stroke: #BF5111;
        stroke-width: 1.4;        
    }

    .ema2 {
        stroke: #BB00FF;
        stroke-width: 1.4;      
    }

   .flatline {
        stroke: #ffffff;
        stroke-width: 1.2;        
    }

    .stoploss {
        stroke: #FFD800;
        stroke-width: 0.8; 
        opacity: 0.8;     
    }

    .target {
        stroke: #BE5EFF;
        stroke-width: 0.8;      
        opacity: 0.8;
    }

    path.ohlc {
        stroke: #ffffff;
        stroke-width: 1.2;
    }

    path.ohlc.up {
        stroke: #00AA00;
        stroke-width: 1.8;
    }

    path.ohlc.down {
        stroke: #FF0000;
        stroke-width: 1.8;
    }

    .supstance path {
        stroke: white;
        stroke-width: 0.8;
        stroke-dasharray: 2, 2;
    }

    .verticalline {
        stroke: grey;
        stroke-width: 0.8;
        stroke-dasharray: 2, 2;
    }	

    .mouseover .supstance path {
        stroke-width: 1.5;
    }

    .dragging .axisannotation path {
        fill: blue;
        stroke: blue;
    }
    
    .dragging .axisannotation text {
        fill: #fff;
    }

    .interaction path {
        pointer-events: all;
        cursor: ns-resize;
        stroke: blue;
        stroke-width: 1;
    }

    .axisannotation path {
        fill: #17202A;
        stroke: #17202A;
    }

    .trendline path {
        stroke: white;
        stroke-width: 0.8;
    }

    .trendline circle {
        stroke-width: 0;
        display: none;
    }

    .mouseover .trendline path {
        stroke-width: 1;
    }

    .mouseover .trendline circle {
        stroke-width: 1;
        display: inline;
    }

    .dragging .trendline {
        stroke: darkblue;
    }

    .interaction path, .interaction circle {
        pointer-events: all;
    }

    .interaction .body {
        cursor: move;
    }

    .interaction .start, .interaction .end {
        cursor: nwse-resize;
    }

    path.tradearrow {
        stroke: none;
    }

    path.tradearrow.buy {
        fill: #FFD800;
    }

    path.tradearrow.hold {
        stroke: #3881FF;
    }

    path.tradearrow.sell {
        fill: #BE5EFF;
    }

    .tradearrow path.highlight {
        fill: none;
        stroke-width: 2;
    }

    .tradearrow path.highlight.buy {
        stroke: #FFD800;
    }

    .tradearrow path.highlight.hold {
        stroke: #3881FF;
    }

    .tradearrow path.highlight.sell {
        stroke: #BE5EFF;
    }

    .bollinger path {
        fill: none;
        stroke-width: 1;
    }

    .bollinger .upper {
        stroke: #F4D03F;
        stroke-width: 1;
    }
    
    .bollinger .lower {
        stroke: #2ECC71;
        stroke-width: 1;
    }

   .compareline1 {
        stroke: #F1C40F;
        stroke-width: 1.4;     
        font-size: 16px;
        text-anchor: middle;  
    }

    .compareline2 {
        stroke: #f1470e;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }
    
    .compareline3 {
        stroke: #006600;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }
    
    .compareline4 {
        stroke: #cd56f5;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }
    
    .compareline5 {
        stroke: steelblue;
        stroke-width: 1.4; 
        font-size: 16px;
        text-anchor: middle;            
    }


.tabrow {
  text-align: center;
  list-style: none;
  margin: 6px 0 20px;
  padding: 0;
  line-height: 17px;
  height: 37px;
  overflow: hidden;
  font-size: 12px;
  position: relative;
}

.tabrow li {
  border: 1px solid #7986CB;
  background: #cce6f8;
  //background: #AED6F1;
  background: linear-gradient(top, #AED6F1 50%, #7986CB 100%);
  display: inline-block;
  position:relative;
  z-index: 0;
  border-bottom-left-radius: 6px;
  border-bottom-right-radius: 6px;
  box-shadow: 0 1px 3px rgba(0, 0, 0, 0.4), inset 0 0px 0 #FFF;
  text-shadow: 2 1px #154360;
  margin: 0 -5px;
  padding: 0 " + tabheight + "px;
}

.tabrow a {
  color: #000;
  text-decoration: none;
}

.tabrow li.selected {
  background: #292929;
  color: #fff;
  z-index: 2;
  border-top-color: #292929;
}

.tabrow li.selected a {
  color: #000000;
}


.tabrow:before {
  position: absolute;
  /*content: '';*/
  width: 100%;
  top: 0;
  left: 0;
  border-top: 1px solid #364E6F;
  z-index: 1;
}

.tabrow li:before,
.tabrow li:after {
  border: 1px solid #2874A6;
  position: absolute;
  top: -1px;
  width: 6px;
  height: 6px;
  /*content: '';*/
}

.tabrow li:before {
  left: -7px;
  border-top-right-radius: 6px;
  border-width: 1px 1px 0px 0px;
  box-shadow: 2px 0px 0 #364E6F;
}

.tabrow li:after {
  right: -7px;
  border-top-left-radius: 6px;
  border-width: 1px 0px 0px 1px;
  box-shadow: -2px 0px 0 #364E6F;
}

.tabrow li.selected:before {
  box-shadow: 2px 0px 0 #FFF;
}

.tabrow li.selected:after {
  box-shadow: -2px 0px 0 #FFF;
}   
</style>"
            ' Only chartcolor 0 returns the first palette; every other value, negative or above 1
            ' included, returns the dark one.
            If Form13.chartcolor = 0 Then
                Return style1
            Else
                Return style2
            End If
        ElseIf String.Equals(mycode, "zoomcode") Then
            ' Zoom-page stylesheet for chartcolor 0. rect.pane gets cursor: move and
            ' pointer-events: all, so the pane still receives mouse events for dragging even
            ' though its fill is none. #tabmenu is absolutely positioned with its top set to
            ' WebBrowser2.Height - 30. For example, a 600-pixel-high browser gives top:570px,
            ' pinning the tab bar to the last 30 pixels of the view. That number is fixed when the
            ' string is built, so a resized browser keeps the old offset until mystyle runs again.
            ' The .tabrow top margin here is 4px, where the other sheets use 6px.
            Dim tabstyle1 As String = "<style>
    body {
        font: 10px sans-serif;
    }

    text {
        fill: #000;
    }

    path.loader {
        fill: #4D4D4D;
        stroke: #4D4D4D;
    }

    path.candle {
        stroke: #000000;
    }

    path.candle.body {
        stroke-width: 0;
    }

    path.candle.up {
        fill: #00AA00;
        stroke: #00AA00;
    }

    path.candle.down {
        fill: #FF0000;
        stroke: #FF0000;
    }

    rect.pane {
        cursor: move;
        fill: none;
        pointer-events: all;
    }
    
     path.volume {
        fill: #777777;
    }

    .y.annotation.right path {
       fill: #00AA00;
       stroke: none; 
    }

    .x.annotation.top path {
        fill: #DDD80E;
        stroke: none; 
    }

    path.ohlc {
        stroke: #000000;
        stroke-width: 1;
    }

    path.ohlc.up {
        stroke: #00AA00;
    }

    path.ohlc.down {
        stroke: #FF0000;
    }

    path { 
	stroke: steelblue;
	stroke-width: 2;
	fill: none;
    }

    .axis path,
    .crosshair path,
    .axisannotation path,
    .volume,
    .axis line {
	fill: none;
	stroke: grey;
	stroke-width: 1;
	shape-rendering: crispEdges;
    }

    path.tradearrow {
        stroke: none;
    }

    path.tradearrow.buy {
        fill: blue;
    }

    path.tradearrow.hold {
        stroke: #9900FF;
    }

    path.tradearrow.sell {
        fill: #6A0057;
    }

    .tradearrow path.highlight {
        fill: none;
        stroke-width: 2;
    }

    .tradearrow path.highlight.buy {
        stroke: blue;
    }

    .tradearrow path.highlight.hold {
        stroke: #9900FF;
    }

    .tradearrow path.highlight.sell {
        stroke: #6A0057;
    }

	#tabmenu {
    width:100%;
    top:" + CStr(Form13.WebBrowser2.Height - 30) + "px;
    background-color:white;
    border:1px solid white;
    position:absolute;
	} 

.tabrow {
  text-align: center;
  list-style: none;
  margin: 4px 0 20px;
  padding: 0;
  line-height: 17px;
  height: 37px;
  overflow: hidden;
  font-size: 12px;
  position: relative;
}

.tabrow li {
  border: 1px solid #364E6F;
  background: #7986CB;
  background: linear-gradient(top, #AED6F1 50%, #7986CB 100%);
  display: inline-block;
  position:relative;
  z-index: 0;
  border-bottom-left-radius: 6px;
  border-bottom-right-radius: 6px;
  box-shadow: 0 1px 3px rgba(0, 0, 0, 0.4), inset 0 0px 0 #FFF;
  text-shadow: 2 1px #154360;
  margin: 0 -5px;
  padding: 0 " + tabheight + "px;
}

.tabrow a {
  color: #fff;
  text-decoration: none;
}

.tabrow li.selected {
  background: #fff;
  color: #000000;
  z-index: 2;
  border-top-color: #fff;
}

.tabrow li.selected a {
  color: #000000;
}


.tabrow:before {
  position: absolute;
  /*content: '';*/
  width: 100%;
  top: 0;
  left: 0;
  border-top: 1px solid #364E6F;
  z-index: 1;
}

.tabrow li:before,
.tabrow li:after {
  border: 1px solid #2874A6;
  position: absolute;
  top: -1px;
  width: 6px;
  height: 6px;
  /*content: '';*/
}

.tabrow li:before {
  left: -7px;
  border-top-right-radius: 6px;
  border-width: 1px 1px 0px 0px;
  box-shadow: 2px 0px 0 #364E6F;
}

.tabrow li:after {
  right: -7px;
  border-top-left-radius: 6px;
  border-width: 1px 0px 0px 1px;
  box-shadow: -2px 0px 0 #364E6F;
}

.tabrow li.selected:before {
  box-shadow: 2px 0px 0 #FFF;
}

.tabrow li.selected:after {
  box-shadow: -2px 0px 0 #FFF;
}

</style>"
            ' Dark zoom stylesheet for any nonzero chartcolor, with a #292929 background. It
            ' declares the text rule twice, fill #000 and then fill #DDDDDD; with equal
            ' specificity the later one wins, so text renders #DDDDDD. #tabmenu uses the same
            ' Height - 30 offset on a #292929 background. Its .x.annotation path rule has no .top
            ' qualifier, so it colors x annotations on any edge, while the light zoom sheet
            ' targets only .x.annotation.top. Trade arrows switch to #FFD800 for buy and #BE5EFF
            ' for sell.
            Dim tabstyle2 As String = "<style>
    body {
        font: 10px sans-serif;
        background-color: #292929;
    }

    text {
        fill: #000;
    }

    path.loader {
        fill: #DDDDDD;
        stroke: #DDDDDD;
    }

    path.candle {
        stroke: #ffffff;
    }

    path.candle.body {
        stroke-width: 0;
    }

    path.candle.up {
        fill: #00AA00;
        stroke: #00AA00;
    }

    path.candle.down {
        fill: #FF0000;
        stroke: #FF0000;
    }

    rect.pane {
        cursor: move;
        fill: none;
        pointer-events: all;
    }
    
     path.volume {
        fill: #DDDDDD;
    }

    text {
    fill: #DDDDDD;
    }

    .y.annotation.right path {
        //fill: #FF0000;
        fill: #6C3483;
        stroke: none; 
    }

    .x.annotation path {
        fill: #006600;
        stroke: none; 
    }

    path.ohlc {
        stroke: #ffffff;
        stroke-width: 1;
    }

    path.ohlc.up {
        stroke: #00AA00;
    }

    path.ohlc.down {
        stroke: #FF0000;
    }

    path { 
	stroke: steelblue;
	stroke-width: 2;
	fill: none;
    }

    .axis path,
    .crosshair path,
    .axisannotation path,
    .volume,
    .axis line {
	fill: none;
	stroke: grey;
	stroke-width: 1;
	shape-rendering: crispEdges;
    }

    path.tradearrow {
        stroke: none;
    }

    path.tradearrow.buy {
        fill: #FFD800;
    }

    path.tradearrow.hold {
        stroke: #3881FF;
    }

    path.tradearrow.sell {
        fill: #BE5EFF;
    }

    .tradearrow path.highlight {
        fill: none;
        stroke-width: 2;
    }

    .tradearrow path.highlight.buy {
        stroke: #FFD800;
    }

    .tradearrow path.highlight.hold {
        stroke: #3881FF;
    }

    .tradearrow path.highlight.sell {
        stroke: #BE5EFF;
    }

	#tabmenu {
    width:100%;
    top:" + CStr(Form13.WebBrowser2.Height - 30) + "px;
    background-color:#292929;
    border:1px #292929;
    position:absolute;
	} 

.tabrow {
  text-align: center;
  list-style: none;
  margin: 6px 0 20px;
  padding: 0;
  line-height: 17px;
  height: 37px;
  overflow: hidden;
  font-size: 12px;
  position: relative;
}

.tabrow li {
  border: 1px solid #7986CB;
  background: #cce6f8;
  //background: #AED6F1;
  background: linear-gradient(top, #AED6F1 50%, #7986CB 100%);
  display: inline-block;
  position:relative;
  z-index: 0;
  border-bottom-left-radius: 6px;
  border-bottom-right-radius: 6px;
  box-shadow: 0 1px 3px rgba(0, 0, 0, 0.4), inset 0 0px 0 #FFF;
  text-shadow: 2 1px #154360;
  margin: 0 -5px;
  padding: 0 " + tabheight + "px;
}

.tabrow a {
  color: #000;
  text-decoration: none;
}

.tabrow li.selected {
  background: #292929;
  color: #fff;
  z-index: 2;
  border-top-color: #292929;
}

.tabrow li.selected a {
  color: #000000;
}


.tabrow:before {
  position: absolute;
  /*content: '';*/
  width: 100%;
  top: 0;
  left: 0;
  border-top: 1px solid #364E6F;
  z-index: 1;
}

.tabrow li:before,
.tabrow li:after {
  border: 1px solid #2874A6;
  position: absolute;
  top: -1px;
  width: 6px;
  height: 6px;
  /*content: '';*/
}

.tabrow li:before {
  left: -7px;
  border-top-right-radius: 6px;
  border-width: 1px 1px 0px 0px;
  box-shadow: 2px 0px 0 #364E6F;
}

.tabrow li:after {
  right: -7px;
  border-top-left-radius: 6px;
  border-width: 1px 0px 0px 1px;
  box-shadow: -2px 0px 0 #364E6F;
}

.tabrow li.selected:before {
  box-shadow: 2px 0px 0 #FFF;
}

.tabrow li.selected:after {
  box-shadow: -2px 0px 0 #FFF;
}
</style>"
            ' Same selection rule as the candle branch: only chartcolor 0 returns the light zoom
            ' sheet.
            If Form13.chartcolor = 0 Then
                Return tabstyle1
            Else
                Return tabstyle2
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns only the .tabrow tab-bar rules, with none of mystyle's chart or body styling, in the
    ''' palette picked by Form13.chartcolor. The width check runs before the Try, so an exception
    ''' raised while reading WebBrowser2 reaches the caller. Anything thrown inside the Try is
    ''' caught, and the function then returns Nothing.
    ''' </summary>
    Public Function tabstyle()
        Dim tabheight As String = "30"
        ' Below 770 pixels wide the tabs get 20px side padding, otherwise 30px; for example, 769
        ' gives 20 and 770 gives 30.
        If Form13.WebBrowser2.Width < 770 Then
            tabheight = 20
        Else
            tabheight = 30
        End If

        ' The Catch block is empty, so an exception while building or choosing a string ends the
        ' function with its default result, Nothing, and the caller receives no tab rules.
        Try
            ' Tab palette for chartcolor 0: blue #7986CB tabs with #364E6F borders and white link
            ' text. The tabs overlap through their -5px side margins, so the selected tab's
            ' z-index 2 lifts the white active tab over its neighbours. These rules repeat the tab
            ' section of mystyle's first candle sheet word for word, so a change to the tab look
            ' needs the same edit in both places.
            Dim style1 As String = "<style>
.tabrow {
  text-align: center;
  list-style: none;
  margin: 6px 0 20px;
  padding: 0;
  line-height: 17px;
  height: 37px;
  overflow: hidden;
  font-size: 12px;
  position: relative;
}

.tabrow li {
  border: 1px solid #364E6F;
  background: #7986CB;
  background: linear-gradient(top, #AED6F1 50%, #7986CB 100%);
  display: inline-block;
  position:relative;
  z-index: 0;
  border-bottom-left-radius: 6px;
  border-bottom-right-radius: 6px;
  box-shadow: 0 1px 3px rgba(0, 0, 0, 0.4), inset 0 0px 0 #FFF;
  text-shadow: 2 1px #154360;
  margin: 0 -5px;
  padding: 0 " + tabheight + "px;
}

.tabrow a {
  color: #fff;
  text-decoration: none;
}

.tabrow li.selected {
  background: #fff;
  color: #000000;
  z-index: 2;
  border-top-color: #fff;
}

.tabrow li.selected a {
  color: #000000;
}


.tabrow:before {
  position: absolute;
  /*content: '';*/
  width: 100%;
  top: 0;
  left: 0;
  border-top: 1px solid #364E6F;
  z-index: 1;
}

.tabrow li:before,
.tabrow li:after {
  border: 1px solid #2874A6;
  position: absolute;
  top: -1px;
  width: 6px;
  height: 6px;
  /*content: '';*/
}

.tabrow li:before {
  left: -7px;
  border-top-right-radius: 6px;
  border-width: 1px 1px 0px 0px;
  box-shadow: 2px 0px 0 #364E6F;
}

.tabrow li:after {
  right: -7px;
  border-top-left-radius: 6px;
  border-width: 1px 0px 0px 1px;
  box-shadow: -2px 0px 0 #364E6F;
}

.tabrow li.selected:before {
  box-shadow: 2px 0px 0 #FFF;
}

.tabrow li.selected:after {
  box-shadow: -2px 0px 0 #FFF;
}
</style>"

            ' Tab palette for every nonzero chartcolor: grey #DDDDDD tabs with a 2px #999999
            ' border, black link text and a white selected tab. This differs from the tab rules in
            ' mystyle's dark sheets, which use #cce6f8 tabs and a #292929 selected tab.
            Dim style2 As String = "<style>
.tabrow {
  text-align: center;
  list-style: none;
  margin: 6px 0 20px;
  padding: 0;
  line-height: 17px;
  height: 37px;
  overflow: hidden;
  font-size: 12px;
  position: relative;
}

.tabrow li {
  border: 2px solid #999999;
  background: #DDDDDD;
  background: linear-gradient(top, #AED6F1 50%, #7986CB 100%);
  display: inline-block;
  position:relative;
  z-index: 0;
  border-bottom-left-radius: 6px;
  border-bottom-right-radius: 6px;
  box-shadow: 0 1px 3px rgba(0, 0, 0, 0.4), inset 0 0px 0 #FFF;
  text-shadow: 2 1px #154360;
  margin: 0 -5px;
  padding: 0 " + tabheight + "px;
}

.tabrow a {
  color: #000;
  text-decoration: none;
}

.tabrow li.selected {
  background: #fff;
  color: #000;
  z-index: 2;
  border-top-color: #fff;
}

.tabrow li.selected a {
  color: #000000;
}


.tabrow:before {
  position: absolute;
  /*content: '';*/
  width: 100%;
  top: 0;
  left: 0;
  border-top: 1px solid #364E6F;
  z-index: 1;
}

.tabrow li:before,
.tabrow li:after {
  border: 1px solid #2874A6;
  position: absolute;
  top: -1px;
  width: 6px;
  height: 6px;
  /*content: '';*/
}

.tabrow li:before {
  left: -7px;
  border-top-right-radius: 6px;
  border-width: 1px 1px 0px 0px;
  box-shadow: 2px 0px 0 #364E6F;
}

.tabrow li:after {
  right: -7px;
  border-top-left-radius: 6px;
  border-width: 1px 0px 0px 1px;
  box-shadow: -2px 0px 0 #364E6F;
}

.tabrow li.selected:before {
  box-shadow: 2px 0px 0 #FFF;
}

.tabrow li.selected:after {
  box-shadow: -2px 0px 0 #FFF;
}
</style>"

            ' Same choice as in mystyle: chartcolor 0 selects style1, and any other value selects
            ' style2.
            If Form13.chartcolor = 0 Then
                Return style1
            Else
                Return style2
            End If
        Catch ex As Exception

        End Try

    End Function
End Module
