''' <summary>
''' Asserts that verify.trial(30, 0, 0, 0) returns a pair whose Key is 0.
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub TrialCheckRefusesWithoutTheLicenceServer()
        Dim result As KeyValuePair(Of Integer, Integer) = LorveRio.verify.trial(30, 0, 0, 0)
        Assert.Equal(0, result.Key)
    End Sub

End Class
