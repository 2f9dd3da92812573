' Stops whichever of the form's five timers are running and calls the method paired with each one
' once more. It also supplies two tool strip renderers: one with square corners and one that
' paints status labels on the system control colour. The handler relies on the timers plus the
' shared filename, currentsymbol and currentname fields.
Imports System.Data.SqlClient
Imports System.Net.NetworkInformation
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports XYChartNet
Imports MetaLib
Imports System.CodeDom.Compiler
Imports System.Threading
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Management
Imports Newtonsoft.Json
Imports System.Xml

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

#Region "Methods to load splitcontainer, dividend and split grids, Link to browser to view the full income statements, keystatistics, summery and profile of a company, buy and sell transactions  and the additon of alerts functions"

    ''' <summary>
    ''' Each timer is checked on its own, so one click can stop several of them. A timer is disabled
    ''' before its paired method runs. An exception from any paired method is caught and ignored,
    ''' and the timers after it are then left unchecked.
    ''' </summary>
    Private Sub ToolStripButton45_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Timer1.Enabled = False Then

            Else
                Timer1.Enabled = False
                GraphToolStripMenuItem_Click(Me, e)
            End If

            If Timer2.Enabled = False Then

            Else
                Timer2.Enabled = False
                GraphToolStripMenuItem1_Click(Me, e)
            End If

            If Timer3.Enabled = False Then

            Else
                Timer3.Enabled = False

                ' Only these two file names lead to a call. For any other name, Timer3 is stopped
                ' and nothing is rerun.
                If filename = "portfolio.xml" Then
                    TableToolStripMenuItem_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    TableToolStripMenuItem1_Click(Me, e)
                End If

            End If

            If Timer4.Enabled = False Then

            Else
                Timer4.Enabled = False
                createcharts(currentsymbol, currentname)
            End If

            If Timer5.Enabled = False Then

            Else
                Timer5.Enabled = False
                plotintraday(2, 0, 0)
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region
#Region "Mainform Renderer"

    Public Class MainFormToolStripRenderer
        Inherits ToolStripProfessionalRenderer

        Public Sub New()
            MyBase.New()

            ' Turns off the rounded corners that the professional renderer draws by default.
            Me.RoundedEdges = False
        End Sub

    End Class

    Private Class MyRender
        Inherits ToolStripSystemRenderer

        Public Sub New()
        End Sub

        Protected Overrides Sub OnRenderToolStripStatusLabelBackground(ByVal e As ToolStripItemRenderEventArgs)
            ' The content area is filled first, so each status label gets a solid system control
            ' background under whatever the base renderer draws.
            e.Graphics.FillRectangle(SystemBrushes.Control, e.Item.ContentRectangle)
            MyBase.OnRenderToolStripStatusLabelBackground(e)
        End Sub


    End Class

#End Region


End Class
