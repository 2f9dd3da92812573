' Converts between Unix timestamps in seconds from midnight 1 January 1970 and DateTime values.
Imports System.Drawing.Printing

Imports System
Imports System.Windows.Forms
Imports XYChartNet
Imports MetaLib
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Function UnixTimestampToDateTime(ByVal _UnixTimeStamp As Long) As DateTime
        ' The epoch has no time zone kind, so neither method converts between UTC and local time.
        Dim _unixBaseTime As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Return _unixBaseTime.AddSeconds(_UnixTimeStamp)
    End Function

    Function DateTimeToUnixTimestamp(ByVal _DateTime As DateTime) As Long
        Dim _unixBaseTime As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Dim timeDiff As TimeSpan = _DateTime.Subtract(_unixBaseTime)
        ' Fix cuts fractions toward zero, so 1.9 seconds gives 1 and -1.5 gives -1.
        Return CLng(Fix(timeDiff.TotalSeconds))
    End Function

End Class
