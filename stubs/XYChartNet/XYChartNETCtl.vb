' Stand-in for the XYChartNet chart control: it keeps what the program sets and draws each visible
' profile's first NumSamples rows of ChartData (column 2p = x, 2p+1 = y) as a plain line in the
' profile's colour, scaled to the data, under the title. Samples whose x or y is 1E300 or more in
' size (the program's "no value") are left out and break the line. Only the members the program calls.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace XYChartNet
    Public Class XYChartNETCtl
        Inherits UserControl

        Public Enum LineOptions
            None = 0 : NOLINE = 0 : loNone = 0 : LO_None = 0 : almNone = 0 : LineOff = 0 : lNone = 0 : LINE_NODRAW = 0 : LineDiscarded = 0 : Off = 0
            LINE = 1 : LINEOPTION = 1 : loLine = 1 : LO_BasicLine = 1 : almLine = 1 : LineOn = 1 : lSolid = 1
            LINE_CONNECTSAMPLES = 1 : Solid = 1 : LineSolid = 1 : Dotted = 2 : DottedLine = 2
        End Enum
        Public Enum StyleOptions
            SOLID = 1 : almSolidLine = 1 : stSolid = 1 : STYLE_SOLID = 1 : S1 = 1
        End Enum
        Public Enum WidthOptions ' values are pixel widths
            THIN = 1 : WIDTHOPTION_THIN = 1 : almThinLine = 1
            Wide2 = 2 : WIDTHOPTION_MEDIUM = 2 : W2 = 2 : MEDIUM = 2 : WO_Width2 = 2 : almNormalLine = 2 : wNormal = 2
            PIXELWIDTH_2 = 2 : Med = 2 : Line2 = 2 : Thin2 = 2 : Two = 2
            Width3 = 3 : Option_3 = 3 : WIDTHOPTION_THICK = 3 : W3 = 3 : almThickLine = 3 : wThick = 3 : PIXELWIDTH_3 = 3
            P3 = 3 : Line3 = 3 : Three = 3 : wLineWidth4 = 4 : almThickestLine = 4 : P4 = 4 : cs5Pixels = 5 : P5 = 5
        End Enum
        Public Enum ScaleModes
            Auto = 0 : Normal = 0 : AutoMaxMin = 0 : AutoMaxAutoMin = 0 : SCALEMODE_AUTO = 0 : smAuto = 0 : SM_Linear = 0 : Automatic = 0
            smFloating = 0 : enModeAutoScale = 0 : SCALEMODE_FROMDATA = 0
            Manual = 1 : smManual = 1 : modeManual = 1 : msdManual = 1 : SCALEMODE_MANUAL = 1 : ManualRange = 1 : ManualScale = 1
        End Enum
        Public Enum FormatStyles
            General = 0 : [Decimal] = 0 : Standard = 0 : PlainFormat = 0 : sfAuto = 0 : enNumberH = 0 : Notation = 0
            DateTime = 1 : FORMAT_DATETIME = 1 : fsDateTime = 1 : FS_HorMinSec = 1 : formatLinDay = 1 : almDateTime = 1
            YYMMDD = 1 : dtfHours = 1 : DateByOleDate = 1
        End Enum
        Public Enum MarkerStyleOptions
            MARKER_X = 0 : almTriangle : Star4Pointed : Circle
        End Enum
        Public Enum GradientOptions
            GO_None = 0 : BackGround : DoubleColor : linear : LeftRight
        End Enum
        Public Enum OrientationOptions
            Horizontal = 0 : Vertical : Diagonal_Down : OO_TopLeftBottomRight
        End Enum
        Public Enum PositionOptions
            Top = 0 : PO_Top = 0 : TopLeft = 1 : Top_Left = 1
        End Enum
        Public Enum ParameterOptions
            Xaxis_Yaxis_C = 0
        End Enum

        Public Class C_Title
            Public Label As String = "", Font As New Font("Arial", 8.0!), Color As Color = Color.Black
        End Class
        Public Class C_Border
            Public LineOption As LineOptions
        End Class
        Public Class C_LogEvent
            Public CTRLInstName As String, FormName As String, DisplayErrorMsg As Boolean
        End Class
        Public Class C_Chart3D
            Public Visible As Boolean, UseMyParameters As Boolean
        End Class
        Public Class C_KeyParameter
            Public SaveLayoutOption As ParameterOptions, ShareHostGraph As Boolean
        End Class
        Public Class C_Gradient
            Public GradientOption As GradientOptions, StartColor As Color, EndColor As Color, Orientation As OrientationOptions
        End Class
        Public Class C_Plot
            Public Transparent As Boolean, Border As New C_Border
        End Class
        Public Class C_Toolbar
            Public Visible As Boolean, BackColor As Color, Dock As PositionOptions
        End Class
        Public Class C_Legend
            Public Visible As Boolean, BorderVisible As Boolean, YScaleVisible As Boolean
        End Class
        Public Class C_Crosshairs
            Public YCoordInLegend As Boolean, Color As Color, Width As WidthOptions, CoordsBackcolor As Color
            Public HorizontalVisible As Boolean, VerticalVisible As Boolean
        End Class
        Public Class C_YStack
            Public HeightPercentage As Double, NumYScales As Integer
        End Class
        Public Class C_Scale
            Public LabelColor As Color, TicksColor As Color, FormatStyle As FormatStyles, DateTimeFormat As String
            Public Label As String, LabelVertical As String, Visible As Boolean
            Public ScaleMode As ScaleModes, ScaleManualMin As Double, ScaleManualMax As Double
        End Class
        Public Class C_Grid
            Public LineOption As LineOptions, LineColor As Color, LineWidth As WidthOptions
        End Class
        Public Class C_Axis
            Public Scale As New C_Scale, Grid As New C_Grid
        End Class
        Public Class C_ProfileArray
            Public Enum Xscales
                BottomXaxis
            End Enum
            Public Enum Yscales
                LeftYaxis
            End Enum
            Public Label As String = "", LineColor As Color = Color.Black, LineOption As LineOptions, LineStyle As StyleOptions
            Public LineWidth As WidthOptions = WidthOptions.THIN, MarkerOption As LineOptions, MarkerSize As Integer
            Public MarkerFillColor As Color, MarkerStyle As MarkerStyleOptions, NumSamples As Integer, Visible As Boolean = True
            Public XScale As Integer, YScale As Integer
        End Class

        Public Event PlotDoubleClick(Index As Integer, xPos As Integer, yPos As Integer)
        Public Event CrossHairsSelected()

        Public Title As New C_Title, Border As New C_Border, LogEvent As New C_LogEvent, Chart3D As New C_Chart3D
        Public KeyParameter As New C_KeyParameter, Gradient As New C_Gradient, Plot As New C_Plot, Toolbar As New C_Toolbar
        Public Legend As New C_Legend, Crosshairs As New C_Crosshairs
        Public NumProfiles As Integer, NumXScales As Integer, NumYScales As Integer, NumYStacks As Integer, YStacking As Boolean
        Public ChartData As Double(,), ZoomWindowColor As Color
        Private ReadOnly stacks As New List(Of C_YStack), xaxes As New List(Of C_Axis), yaxes As New List(Of C_Axis)
        Private ReadOnly profiles As New List(Of C_ProfileArray)

        ' Indexed sub-objects are made as the program first asks for them.
        Private Shared Function Item(Of T As New)(list As List(Of T), i As Integer) As T
            While list.Count <= i : list.Add(New T) : End While
            Return list(i)
        End Function
        Public ReadOnly Property YStack(i As Integer) As C_YStack
            Get
                Return Item(stacks, i)
            End Get
        End Property
        Public ReadOnly Property XAxis(i As Integer) As C_Axis
            Get
                Return Item(xaxes, i)
            End Get
        End Property
        Public ReadOnly Property YAxis(i As Integer) As C_Axis
            Get
                Return Item(yaxes, i)
            End Get
        End Property
        Public ReadOnly Property Profile(i As Integer) As C_ProfileArray
            Get
                Return Item(profiles, i)
            End Get
        End Property

        Public Sub ClearChartData()
            ChartData = Nothing
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics, top = 2
            If Title.Label <> "" Then
                Using b As New SolidBrush(Title.Color)
                    g.DrawString(Title.Label, Title.Font, b, 4, top)
                End Using
                top += CInt(g.MeasureString(Title.Label, Title.Font).Height) + 2
            End If
            If ChartData Is Nothing Then Return
            ' Profiles to draw, the x range over all of them and a y range per Y scale.
            Dim drawn As New List(Of Integer), ymin As New Dictionary(Of Integer, Double), ymax As New Dictionary(Of Integer, Double)
            Dim xmin = Double.MaxValue, xmax = Double.MinValue
            For p = 0 To Math.Min(NumProfiles, profiles.Count) - 1
                Dim pr = profiles(p), n = Math.Min(pr.NumSamples, ChartData.GetLength(0))
                If Not pr.Visible OrElse n < 2 OrElse 2 * p + 1 >= ChartData.GetLength(1) Then Continue For
                drawn.Add(p)
                If Not ymin.ContainsKey(pr.YScale) Then ymin(pr.YScale) = Double.MaxValue : ymax(pr.YScale) = Double.MinValue
                For r = 0 To n - 1
                    If NoValue(r, p) Then Continue For
                    xmin = Math.Min(xmin, ChartData(r, 2 * p)) : xmax = Math.Max(xmax, ChartData(r, 2 * p))
                    ymin(pr.YScale) = Math.Min(ymin(pr.YScale), ChartData(r, 2 * p + 1))
                    ymax(pr.YScale) = Math.Max(ymax(pr.YScale), ChartData(r, 2 * p + 1))
                Next
            Next
            Dim plot As New RectangleF(30, top + 4, Width - 40, Height - top - 14)
            If drawn.Count = 0 OrElse plot.Width < 2 OrElse plot.Height < 2 Then Return
            For Each p In drawn
                Dim pr = profiles(p), n = Math.Min(pr.NumSamples, ChartData.GetLength(0)), pts As New List(Of PointF)
                ' With Y stacking, Y scale s is drawn in stack s, which takes its share of the height.
                Dim pane = plot
                If YStacking AndAlso pr.YScale < NumYStacks Then
                    For s = 0 To pr.YScale - 1
                        pane.Y += CSng(plot.Height * YStack(s).HeightPercentage / 100)
                    Next
                    pane.Height = CSng(plot.Height * YStack(pr.YScale).HeightPercentage / 100)
                End If
                Dim lo = ymin(pr.YScale), yspan = If(ymax(pr.YScale) > lo, ymax(pr.YScale) - lo, 1), xspan = If(xmax > xmin, xmax - xmin, 1)
                Using pen As New Pen(pr.LineColor, Math.Max(1, CInt(pr.LineWidth)))
                    ' Each run of samples with values is drawn as its own line (r = n ends the last run).
                    For r = 0 To n
                        If r < n AndAlso Not NoValue(r, p) Then
                            pts.Add(New PointF(CSng(pane.Left + (ChartData(r, 2 * p) - xmin) / xspan * pane.Width),
                                               CSng(pane.Bottom - (ChartData(r, 2 * p + 1) - lo) / yspan * pane.Height)))
                        Else
                            If pts.Count > 1 Then g.DrawLines(pen, pts.ToArray())
                            pts.Clear()
                        End If
                    Next
                End Using
            Next
        End Sub

        Private Function NoValue(r As Integer, p As Integer) As Boolean
            Return Math.Abs(ChartData(r, 2 * p)) >= 1.0E+300 OrElse Math.Abs(ChartData(r, 2 * p + 1)) >= 1.0E+300
        End Function

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            RaiseEvent PlotDoubleClick(0, e.X, e.Y)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If Crosshairs.HorizontalVisible OrElse Crosshairs.VerticalVisible Then RaiseEvent CrossHairsSelected()
        End Sub
    End Class
End Namespace
