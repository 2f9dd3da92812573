Partial Module checkme
    ''' <summary>
    ''' The Franklin oscillator of the scanned symbol in percent, as analyze and analyze_old leave
    ''' it in syvanix.
    ''' </summary>
    Public ReadOnly Property franklin As ArrayList
        Get
            Return syvanix
        End Get
    End Property
End Module
