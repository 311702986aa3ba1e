Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasFuncionesFinancieras
    Inherits Cultura

    Private ReadOnly f As New FuncionesFinancieras

    <Fact>
    Public Sub TasaInternaDeRetorno()
        Dim flujos As Double() = {-1000, 300, 400, 500}
        ' The flow set is -1000, 300, 400, 500 and 0.1 is passed as the third argument. The two
        ' calls differ only in the flag and in the last argument. The first result must equal 8.9
        ' exactly. The second is compared by xUnit to 3 decimal places, so any value that rounds
        ' to 8.896 passes.
        Assert.Equal(8.9, f.CalcularTIR(flujos, 0.1, True, 2))
        Assert.Equal(8.896, f.CalcularTIR(flujos, 0.1, False, 0), 3)
    End Sub

    <Fact>
    Public Sub PagoPorPeriodo()
        ' The last Assert argument is xUnit's precision, so the result only has to round to 88.85.
        Assert.Equal(88.85, f.CalcularIPmt(0.01, 12, 1000, 0, 0), 2)
    End Sub

    <Fact>
    Public Sub MensualidadesDeCasa()
        ' Every input is passed as text, and only the first nine entries of the returned array are
        ' checked.
        Dim sValores As String() = f.CalcularMensualidadCasas("120000", "120", "0.01", "0.02", "0.16", "1.1")
        ' The first expected values agree with 120000 × 0.01 = 1,200 and 120000 / 120 = 1,000, and
        ' the third is their sum of 2,200.
        Assert.Equal({"$ 1,200.00", "$ 1,000.00", "$ 2,200.00", "$ 2,400.00", "$ 2,784.00", "$ 5,184.00", "$ 1,000.00", "$ 4,984.00", "$ 2,300.00"}, sValores.Take(9))
        ' Los decimales se cortan, como en Formateo.FormatoPrecio.
        Assert.Equal("$ 1,066.66", f.CalcularMensualidadCasas("128000", "120", "0", "0", "0", "1")(1))
    End Sub
End Class
