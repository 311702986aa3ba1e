Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasFormateo
    Inherits Cultura

    Private ReadOnly f As New Formateo

    <Fact>
    Public Sub HoraLegible()
        ' With seconds the input needs six digits and without them four. Input too short for the
        ' requested parts, such as "093", or "0930" when seconds are asked for, gives "-".
        Assert.Equal("09:30:15", f.FormatoHora("093015", True))
        Assert.Equal("09:30", f.FormatoHora("093015", False))
        Assert.Equal("-", f.FormatoHora("093", False))
        Assert.Equal("-", f.FormatoHora("0930", True))
    End Sub

    <Theory>
    <InlineData(1, "15/03/2024")>
    <InlineData(2, "15/Marzo/2024")>
    <InlineData(3, "Viernes, 15/Marzo/2024")>
    <InlineData(4, "a los 15 días del Marzo de 2024")>
    <InlineData(6, "15/Mar/2024")>
    <InlineData(7, "a 15 de Marzo de 2024")>
    <InlineData(8, "2024/03/15")>
    <InlineData(9, "Opción incorrecta")>
    Public Sub FechaLegibleEnCadaFormato(ByVal iFormato As Integer, ByVal sEsperada As String)
        ' All these formats take the same yyyyMMdd input; format 5, which spells the date in
        ' words, is checked in PruebasFuncionesEspecificas.
        Assert.Equal(sEsperada, f.FormatoFecha("20240315", iFormato))
    End Sub

    <Fact>
    Public Sub FechaConSeparadorYFechaErronea()
        ' The third argument replaces "/" as the separator. A six-character date and month 13 both
        ' give "Fecha Erronea".
        Assert.Equal("Sabado, 16-Marzo-2024", f.FormatoFecha("20240316", 3, "-"))
        Assert.Equal("Fecha Erronea", f.FormatoFecha("202403", 1))
        Assert.Equal("Fecha Erronea", f.FormatoFecha("20241345", 1))
    End Sub

    <Fact>
    Public Sub FechaLegibleEnCulturaDeMesPrimero()
        ' Even under en-US the same Spanish text comes out, so reading yyyyMMdd does not depend on
        ' the culture's day and month order. The next test gets es-MX back because xUnit builds a
        ' new instance, which runs the Cultura constructor again.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Assert.Equal("Viernes, 15/Marzo/2024", f.FormatoFecha("20240315", 3))
    End Sub

    <Fact>
    Public Sub PorcentajeConMilesYDecimales()
        ' True keeps the requested decimals and False drops them. A comma is read as the decimal
        ' point, so "1,25" gives 1.25 %, while "1.234" with 5 decimals is expected to be rejected.
        Assert.Equal("1,234,567.89 %", f.FormatoPorcentaje("1234567.891", True, 2))
        Assert.Equal("-123,456 %", f.FormatoPorcentaje("-123456", False, 2))
        Assert.Equal("0.50 %", f.FormatoPorcentaje(".5", True, 2))
        Assert.Equal("12.00 %", f.FormatoPorcentaje("12", True, 2))
        Assert.Equal("1.25 %", f.FormatoPorcentaje("1,25", True, 2))
        Assert.Equal("Dato Invalido", f.FormatoPorcentaje("1.234", True, 5))
    End Sub

    <Fact>
    Public Sub PrecioConSignoMilesYDecimales()
        ' Decimals are cut, not rounded: 123456.789 without decimals gives $ 123,456, not 123,457.
        ' Nothing gives "Dato Invalido".
        Assert.Equal("$ 1,234.50", f.FormatoPrecio("1234.5", True, 2))
        Assert.Equal("$ 123,456", f.FormatoPrecio("123456.789", False, 2))
        Assert.Equal("Dato Invalido", f.FormatoPrecio(Nothing, True, 2))
    End Sub

    <Fact>
    Public Sub CantidadConMiles()
        ' Decimals are cut here too: 1234567.89 becomes 1,234,567.
        Assert.Equal("1,234,567", f.FormatoCantidad("1234567.89"))
        Assert.Equal("123,456", f.FormatoCantidad("123456"))
        Assert.Equal("12", f.FormatoCantidad("12"))
        Assert.Equal("-123,456", f.FormatoCantidad("-123456"))
    End Sub

    <Fact>
    Public Sub DeletreoDeDigitos()
        ' Letters are upper-cased and each digit is spelled out, so "1" becomes "UNO".
        Assert.Equal("A-UNO-B", f.Cadena_to_Deletreo("a1-b"))
    End Sub

    <Fact>
    Public Sub FechaParaBaseDeDatos()
        ' The expected inputs need a two-digit day and a four-digit year, and the month as digits
        ' or a Spanish name, full or abbreviated. English names, "de" wording and short forms are
        ' rejected.
        Assert.Equal("20240315", f.Formato_Fecha_BaseDatos("15/03/2024"))
        Assert.Equal("20240315", f.Formato_Fecha_BaseDatos("15/Marzo/2024"))
        Assert.Equal("20241201", f.Formato_Fecha_BaseDatos("01-dic-2024"))
        Assert.Equal("Fecha Incorrecta", f.Formato_Fecha_BaseDatos("15/March/2024"))
        Assert.Equal("Fecha Incorrecta", f.Formato_Fecha_BaseDatos("15 de marzo 2024"))
        Assert.Equal("Fecha Incorrecta", f.Formato_Fecha_BaseDatos("1/3/24"))
        Assert.Equal("Fecha Incorrecta", f.Formato_Fecha_BaseDatos("1/Marzo/2024"))
        Assert.Equal("Fecha Incorrecta", f.Formato_Fecha_BaseDatos("1/Mar/2024"))
    End Sub

    <Fact>
    Public Sub TextoEnFormatoTitulo()
        Assert.Equal("Hola Mundo Cruel", f.Cadena_a_FormatoTitulo("hola MUNDO cruel"))
        Assert.Equal("", f.Cadena_a_FormatoTitulo(""))
    End Sub

    <Fact>
    Public Sub RellenoDeCadena()
        ' The last argument True pads on the left, as in "7" to "007"; otherwise padding goes on
        ' the right. With the third argument True, spaces come out as &nbsp;. Text already longer
        ' than the length is kept whole.
        Assert.Equal("007", f.Rellena_Cadena("7", 3, False, "0", True))
        Assert.Equal("ab&nbsp;&nbsp;", f.Rellena_Cadena("ab", 4, True, " "))
        Assert.Equal("ab  ", f.Rellena_Cadena("ab", 4, False, " "))
        Assert.Equal("abcdef", f.Rellena_Cadena("abcdef", 4, False, "*"))
    End Sub

    <Fact>
    Public Sub FichaHistorica()
        ' A single "@" becomes a space and "@@|" becomes "@ ". With True, CR and LF each become
        ' <br>, so CRLF gives two; with False, line breaks are removed.
        Assert.Equal("Hola Mundo", f.Formatea_FichaHistorica("Hola@Mundo", False))
        Assert.Equal("Alta@ Baja<br><br>Ok@ ", f.Formatea_FichaHistorica("Alta@@|Baja" & vbCrLf & "Ok@@|", True))
        Assert.Equal("Alta@ BajaOk@ ", f.Formatea_FichaHistorica("Alta@@|Baja" & vbCrLf & "Ok@@|", False))
        Assert.Equal("a@ b<br>c", f.Formatea_FichaHistorica("a@@|b" & vbLf & "c", True))
        Assert.Equal("", f.Formatea_FichaHistorica("", False))
        Assert.Equal("x", f.Formatea_FichaHistorica("x", False))
    End Sub

    <Fact>
    Public Sub SinAcentos()
        ' Acute accents and the diaeresis are removed, but ñ is kept.
        Assert.Equal("Perez Alvarez Muller Ibañez", f.Quita_Acentos("Pérez Álvarez Müller Ibáñez"))
    End Sub

    <Fact>
    Public Sub RedondeoANDecimales()
        ' Halves round away from zero on both signs: 12.345 gives 12.35 and -12.345 gives -12.35.
        ' 1.005 gives 1.01 even though the binary double lies just below it, and results are
        ' padded to the decimals asked for. With 0 decimals, 12.6 gives "13." with the point kept.
        ' A non-number throws.
        Assert.Equal("12.35", f.Redondea_Cantidad("12.345", 2))
        Assert.Equal("12.34", f.Redondea_Cantidad("12.344", 2))
        Assert.Equal("2.00", f.Redondea_Cantidad("1.996", 2))
        Assert.Equal("1.01", f.Redondea_Cantidad("1.005", 2))
        Assert.Equal("12.00", f.Redondea_Cantidad("12", 2))
        Assert.Equal("12.50", f.Redondea_Cantidad("12.5", 2))
        Assert.Equal("-12.35", f.Redondea_Cantidad("-12.345", 2))
        Assert.Equal("13.", f.Redondea_Cantidad("12.6", 0))
        Assert.ThrowsAny(Of Exception)(Function() f.Redondea_Cantidad("doce", 2))
    End Sub

    <Fact>
    Public Sub SinSimbolosSQL()
        ' Everything is lower-cased and the quote, the semicolon, "--", DROP and "table" are
        ' removed. With True, @ and - stay. Brackets are escaped as "[[]" and "[]]". Removal
        ' repeats until nothing is left to remove: "selselectect" gives "select", which is then
        ' removed, and "dr;op" loses ";" and then the "drop" that appears.
        Assert.Equal("hola   x", f.EliminaSimbolosSQL("Hola'; DROP table x--", False))
        Assert.Equal("ana@correo-mx.com", f.EliminaSimbolosSQL("Ana@Correo-MX.com", True))
        Assert.Equal("anacorreomx.com", f.EliminaSimbolosSQL("Ana@Correo-MX.com", False))
        Assert.Equal("[[]a[]]", f.EliminaSimbolosSQL("[a]", False))
        Assert.Equal("  ", f.EliminaSimbolosSQL("  ", False))
        Assert.Equal(" ", f.EliminaSimbolosSQL("selselectect dr;op", False))
    End Sub
End Class
