Public Class SmokeTests
    <Fact>
    Public Sub Builds()
        Assert.True(GetType(MT0322.frmMT0322) IsNot Nothing)
    End Sub
End Class
