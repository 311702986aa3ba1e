Imports System.IO
Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasFuncionesEspecificas
    Inherits Cultura

    Private ReadOnly f As New FuncionesEspecificas

    <Fact>
    Public Sub ImporteEnPesosConLetra()
        ' The cents go as two digits over 100; the plain version wraps the text in parentheses
        ' with M.N., while the _MEXICANO one ends in MEXICANOS.
        Assert.Equal("(MIL DOSCIENTOS TREINTA Y CUATRO PESOS 50/100 M.N.)", f.ConvierteMonedaASTexto(1234.5))
        Assert.Equal("UN MILLÓN PESOS 07/100 MEXICANOS", f.ConvierteMonedaASTexto_MEXICANO(1000000.07))
    End Sub

    <Fact>
    Public Sub NumeroConLetra()
        ' Only the whole part is spelled: 21.4 gives "veintiuno".
        Assert.Equal("veintiuno", f.ConvierteNumeroASTexto(21.4))
        Assert.Equal("a los quince días de Marzo de dos mil veinticuatro", New Formateo().FormatoFecha("20240315", 5))
    End Sub

    <Fact>
    Public Sub ImporteEnDolaresConLetra()
        ' True adds the cents in words and False leaves them out. NumeroEnLetras uses the singular
        ' for one unit and "No" for zero.
        Assert.Equal("ONE THOUSAND TWO HUNDRED THIRTY FOUR DOLLARS AND FIFTY SIX CENTS", f.ConvierteMonedaASTextoUSA(1234.56, True))
        Assert.Equal("TWO MILLION TWELVE DOLLARS", f.ConvierteMonedaASTextoUSA(2000012, False))
        Assert.Equal("One Dollar and One Cent", f.NumeroEnLetras(1.01, True))
        Assert.Equal("No Dollars and No Cents", f.NumeroEnLetras(0, True))
    End Sub

    <Fact>
    Public Sub DiaHabilSiguienteYAnterior()
        ' 16 and 17 March 2024 fall on a weekend, so the next business day is Monday the 18th, and
        ' a weekday (the 20th) comes back unchanged. The earlier-day search always steps back: the
        ' 19th gives the 18th, and Monday the 18th gives Friday the 15th.
        Assert.Equal("18/03/2024", f.ProximoDiaHabil("16/03/2024"))
        Assert.Equal("18/03/2024", f.ProximoDiaHabil("17/03/2024"))
        Assert.Equal("20/03/2024", f.ProximoDiaHabil("20/03/2024"))
        Assert.Equal("15/03/2024", f.ProximoDiaHabilAnterior("18/03/2024"))
        Assert.Equal("18/03/2024", f.ProximoDiaHabilAnterior("19/03/2024"))
        Assert.Equal("15/03/2024", f.ProximoDiaHabilAnterior("17/03/2024"))
        Assert.Equal("Fecha Invalida", f.ProximoDiaHabilAnterior("31/02/2024"))
    End Sub

    <Fact>
    Public Sub FechaEnMesesPosteriores()
        ' One month after 31/01/2024 is clamped to 29/02/2024, a leap year. Format "2" gives the
        ' month name and year, and any other format gives a message.
        Assert.Equal("29/02/2024", f.ProximaFechaEnMeses("31/01/2024", "1", "1"))
        Assert.Equal("enero de 2025", f.ProximaFechaEnMeses("31/01/2024", "12", "2"))
        Assert.Equal("Especifique Tipo de Formato", f.ProximaFechaEnMeses("31/01/2024", "1", "3"))
    End Sub

    <Fact>
    Public Sub TiempoTranscurrido()
        ' From 1 to 15 March, type 1 gives 14 and type 3 gives 2. Type 5 gives 570, the minutes
        ' from 08:00 to 17:30 (9.5 × 60).
        Assert.Equal("14", f.DiasTrancurridos("01/03/2024", "15/03/2024", 1))
        Assert.Equal("2", f.DiasTrancurridos("01/03/2024", "15/03/2024", 3))
        Assert.Equal("570", f.DiasTrancurridos("01/03/2024 08:00", "01/03/2024 17:30", 5))
        Assert.Equal("Especifique Tipo de Diferencia", f.DiasTrancurridos("01/03/2024", "15/03/2024", 8))
    End Sub

    <Fact>
    Public Sub EjecutaUnPrograma()
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' A Unix program path is used. An empty return means the process started; the test then
        ' polls for up to 50 × 100 ms, because the file may appear only after the call returns. A
        ' missing program gives a non-empty message.
        Assert.Equal("", f.Ejecuta_Programa_EXE("/bin/touch", sArchivo))
        For i As Integer = 1 To 50
            If File.Exists(sArchivo) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(sArchivo))
        Assert.NotEqual("", f.Ejecuta_Programa_EXE("/no/existe", ""))
    End Sub

    <Fact>
    Public Sub ValorDeUnArchivoINI()
        Dim sArchivo As String = Path.GetTempFileName()
        ' The value is the line after the section header; an absent section gives "" and an absent
        ' file gives a message.
        File.WriteAllLines(sArchivo, {"[SERVIDOR]", "localhost", "[PUERTO]", "8080"})
        Assert.Equal("8080", f.ExtraerInformacionConfigINI(sArchivo, "[PUERTO]"))
        Assert.Equal("", f.ExtraerInformacionConfigINI(sArchivo, "[USUARIO]"))
        Assert.Equal("Archivo No Encontrado", f.ExtraerInformacionConfigINI(sArchivo & ".no", "[PUERTO]"))
    End Sub

    <Fact>
    Public Sub AritmeticaConDecimales()
        ' A comma is accepted as the decimal point. The product 23.625 keeps three decimals
        ' despite the 2 passed, and 10.5 / 2.1 gives 5.
        Assert.Equal("12.75", f.RealizaSumaServidor10("10.5", "2.25", "+", 2))
        Assert.Equal("8.25", f.RealizaSumaServidor10("10,5", "2,25", "-", 2))
        Assert.Equal("23.625", f.RealizaSumaServidor10("10.5", "2.25", "*", 2))
        Assert.Equal("5", f.RealizaSumaServidor10("10.5", "2.1", "/", 0))
    End Sub

    <Fact>
    Public Sub RFCDeNombreYFecha()
        ' The first element is "1" on success. The RFC is built from PE (the paternal surname), L
        ' (the maternal surname), J (the name) and then yyMMdd, giving PELJ850315. An empty
        ' surname, or the short ones "Paz" and "Lo", give "0" and a message.
        Dim sRFC As String() = f.ObtieneRFC("Juan", "Pérez", "López", "15", "03", "1985")
        Assert.Equal({"1", "PELJ850315"}, sRFC.Take(2))
        Assert.True(New Validaciones().Valida_RFC(sRFC(1)))
        Assert.Equal({"0", "Falta Datos"}, f.ObtieneRFC("Juan", "", "López", "15", "03", "1985").Take(2))
        Assert.Equal({"0", "Nombre, Apellido Paterno o Apellido Materno Erroneo"}, f.ObtieneRFC("Juan", "Paz", "Lo", "15", "03", "1985").Take(2))
    End Sub
End Class
