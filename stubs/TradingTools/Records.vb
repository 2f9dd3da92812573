' Replacement for the outside TradingTools library: the record types MetaLib hands out
' (Security, PriceRecord with its date, and the active master record). Root namespace TradingTools.

Public Class Security
    Public Property Symbol As String
    Public Property Name As String
    Friend Property FileNumber As Integer
    Friend Property Fields As Integer
End Class

Public Class PriceRecord
    Public Property [Date] As PriceDate
    ''' <summary>HHMMSS, e.g. 93000 for 09:30; 0 in end-of-day files.</summary>
    Public Property Time As Integer
    Public Property Open As Single
    Public Property High As Single
    Public Property Low As Single
    Public Property Close As Single
    Public Property Volume As Single
End Class

Public Class PriceDate
    ''' <summary>yyyymmdd</summary>
    Public Property MLDateInt As Integer

    ''' <summary>yyyyMMdd text</summary>
    Public ReadOnly Property MLDate As String
        Get
            Return MLDateInt.ToString("D8")
        End Get
    End Property
End Class

Public Class MasterRecord
    Public Property PriceRecords As List(Of PriceRecord)
    Friend Property Security As Security
End Class
