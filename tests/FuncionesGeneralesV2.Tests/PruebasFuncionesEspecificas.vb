Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasFuncionesEspecificas
    Inherits Cultura

    Private ReadOnly f As New FuncionesEspecificas

    <Fact>
    Public Sub ImporteEnPesosConLetra()
        Assert.Equal("(MIL DOSCIENTOS TREINTA Y CUATRO PESOS 50/100 M.N.)", f.ConvierteMonedaASTexto(1234.5))
        Assert.Equal("UN MILLÓN PESOS 07/100 MEXICANOS", f.ConvierteMonedaASTexto_MEXICANO(1000000.07))
    End Sub

    <Fact>
    Public Sub NumeroConLetra()
        Assert.Equal("veintiuno", f.ConvierteNumeroASTexto(21.4))
        Assert.Equal("a los quince días de Marzo de dos mil veinticuatro", New Formateo().FormatoFecha("20240315", 5))
    End Sub
End Class
