Imports Xunit
Public Class SmokeTests
    <Fact>
    Sub Works()
        Assert.Equal("", New Key.Entidades.AReceber().Doc)
    End Sub
End Class
