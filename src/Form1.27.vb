' Adds a toolbar button field and a professional-style renderer that draws toolstrips with square
' corners.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to this button's events.
    ''' </summary>
    Friend WithEvents ToolStripButton51 As System.Windows.Forms.ToolStripButton

#Region " Classes "

    Public Class MainFormToolStripRenderer : Inherits ToolStripProfessionalRenderer
        Public Sub New()
            Me.RoundedEdges = False
        End Sub
    End Class

#End Region

End Class
