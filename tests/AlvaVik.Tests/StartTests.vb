Public Class StartTests
    <Fact>
    Public Sub Placeholder()
        Assert.Equal(0, CInt(tipo_valuta.lira))
    End Sub
End Class
