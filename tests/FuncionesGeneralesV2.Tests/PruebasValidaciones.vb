Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasValidaciones
    Inherits Cultura

    Private ReadOnly v As New Validaciones

    <Fact>
    Public Sub DatosOCampoEnDataSet()
        Dim ds As DataSet = Clientes()
        ' Tables can be given by index, by name or by index as text. The result is true only when
        ' that table exists and has rows, so a Nothing DataSet, a DataSet without tables and the
        ' out-of-range index 2 all give false.
        Assert.True(v.ExisteInfoEnDATASET(ds, 0))
        Assert.True(v.ExisteInfoEnDATASET(ds, "Otra"))
        Assert.True(v.ExisteInfoEnDATASET(ds, "1"))
        Assert.False(v.ExisteInfoEnDATASET(ds, "NoExiste"))
        Assert.False(v.ExisteInfoEnDATASET(Nothing, 0))
        Assert.False(v.ExisteInfoEnDATASET(New DataSet, 0))
        Assert.False(v.ExisteInfoEnDATASET(ds, 2))
        ' Column checks name the table by name or by index text and return false for an unknown
        ' column.
        Assert.True(v.VerificaExistenciaCampo(ds, "Clientes", "Nombre"))
        Assert.True(v.VerificaExistenciaCampo(ds, "1", "V"))
        Assert.False(v.VerificaExistenciaCampo(ds, "0", "Correo"))
        ' The table still exists after this line but has no rows, which is enough to make the next
        ' check false.
        ds.Tables(0).Rows.Clear()
        Assert.False(v.ExisteInfoEnDATASET(ds, "Clientes"))
    End Sub

    <Theory>
    <InlineData("12", "1", "--")>
    <InlineData("", "-1", "Debe Existir Cantidad")>
    <InlineData("0", "-1", "Cantidad CERO Invalida")>
    <InlineData("0.00", "-1", "Cantidad CERO Invalida")>
    <InlineData("12a", "-1", "Cantidad Invalida")>
    <InlineData("-5", "-1", "Cantidades Negativas Invalidas")>
    <InlineData("5-", "-1", "Cantidades Negativas Invalidas")>
    <InlineData("5.5", "-1", "La Cantidad no debe tener Punto Decimal")>
    Public Sub PasosDeValidaCantidad(ByVal sCantidad As String, ByVal sEstado As String, ByVal sMensaje As String)
        ' With all three checks on, each bad input gives "-1" plus its own message, and "0.00"
        ' counts as zero. A minus sign anywhere makes the amount negative. Valid input gives "1"
        ' and "--", and only these first two entries are compared.
        Assert.Equal({sEstado, sMensaje}, v.ValidaCantidad(sCantidad, True, True, True).Take(2))
    End Sub

    <Fact>
    Public Sub ValidaCantidadSinRevisiones()
        ' With the three checks off and the fifth argument True, "-5.5" passes. With the fifth
        ' argument False, an empty string is reported as "Cantidad Invalida" rather than as
        ' missing.
        Assert.Equal({"1", "--"}, v.ValidaCantidad("-5.5", False, False, False, True).Take(2))
        Assert.Equal({"-1", "Cantidad Invalida"}, v.ValidaCantidad("", False, False, False, False).Take(2))
    End Sub

    <Fact>
    Public Sub BanderaDeErrorDeUnDataSet()
        ' A cancel flag of "0" yields "ERROR: " followed by the description. A flag of "1", or a
        ' DataSet without tables, yields "@". A table lacking the error column yields the failure
        ' text.
        Assert.Equal("ERROR: Falla", v.Valida_Existencia_Errores(v.CreaDataSetError("0", "Falla"), 0))
        Assert.Equal("@", v.Valida_Existencia_Errores(v.CreaDataSetError("1", "--"), 0))
        Assert.Equal("@", v.Valida_Existencia_Errores(New DataSet, 0))
        Assert.Equal("Operación NO Existosa. Sw no contiene Campo de Error (DSCANCELADO)", v.Valida_Existencia_Errores(Clientes(), 0))
        Dim ds As DataSet = Clientes()
        ds.Tables.Remove("Otra")
        ' Copy is needed because a DataTable can belong to only one DataSet, and the second
        ' argument then checks table 1 instead of table 0.
        ds.Tables.Add(v.CreaDataSetError("0", "Falla").Tables(0).Copy())
        Assert.Equal("ERROR: Falla", v.Valida_Existencia_Errores(ds, 1))
    End Sub

    <Fact>
    Public Sub CampoDeErrorAgregado()
        ' A table without the error fields gets DsCancelado set to "1" in its rows, so the later
        ' check returns "@".
        Dim ds As DataSet = v.VerificaExistenciaCampoError(Clientes())
        Assert.Equal("1", ds.Tables(0).Rows(0)("DsCancelado"))
        Assert.Equal("@", v.Valida_Existencia_Errores(ds, 0))
        ' An existing "0" flag is kept and not overwritten.
        Dim dsError As DataSet = v.VerificaExistenciaCampoError(v.CreaDataSetError("0", "Falla"))
        Assert.Equal("0", dsError.Tables(0).Rows(0)("DsCancelado"))
        ' Nothing comes back as a DataSet whose first table has the error columns but no rows.
        Dim dsNada As DataSet = v.VerificaExistenciaCampoError(Nothing)
        Assert.Equal(0, dsNada.Tables(0).Rows.Count)
        Assert.True(dsNada.Tables(0).Columns.Contains("DsDescError"))
        Dim dsVacio As New DataSet
        ' A table with no columns still receives DsCancelado.
        dsVacio.Tables.Add("Vacia")
        Assert.True(v.VerificaExistenciaCampoError(dsVacio).Tables(0).Columns.Contains("DsCancelado"))
        ' Una tabla que ya trae el campo, sin renglones o con el valor nulo.
        Dim dsConCampo As DataSet = v.CreaDataSetError("1", "--")
        dsConCampo.Tables(0).Rows.Clear()
        ' When the table already has both columns, no column is added, even with no rows.
        Assert.Equal(2, v.VerificaExistenciaCampoError(dsConCampo).Tables(0).Columns.Count)
        ' The row values follow the column order, DsCancelado then DsDescError, and a null flag
        ' becomes "1".
        dsConCampo.Tables(0).Rows.Add(DBNull.Value, "--")
        Assert.Equal("1", v.VerificaExistenciaCampoError(dsConCampo).Tables(0).Rows(0)("DsCancelado"))
    End Sub

    <Fact>
    Public Sub NulosReemplazados()
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("T")
        t.Columns.Add("Entero", GetType(Integer))
        t.Columns.Add("Texto", GetType(String))
        t.Columns.Add("Fecha", GetType(Date))
        t.Columns.Add("Bandera", GetType(Boolean))
        t.Columns.Add("Octeto", GetType(Byte))
        t.Rows.Add(DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)
        ' Each null is replaced according to its column type: 0 for numbers, a single space for
        ' text, a fixed date for dates and False for booleans.
        Dim fila As DataRow = v.Eliminar_Nulos_En_Dataset(ds, "T").Tables(0).Rows(0)
        Assert.Equal(0, fila("Entero"))
        Assert.Equal(" ", fila("Texto"))
        Assert.Equal(#1/1/1900#, fila("Fecha"))
        Assert.Equal(False, fila("Bandera"))
        Assert.Equal(CByte(0), fila("Octeto"))
    End Sub

    <Fact>
    Public Sub ValorEnUnDataSet()
        Dim ds As DataSet = Clientes()
        ' The blank first row has null values, so a lookup must skip it and not fail on it.
        ds.Tables(0).Rows.InsertAt(ds.Tables(0).NewRow(), 0)
        Assert.True(v.ExisteElementoEnDataSet(ds, "0", "Nombre", "Luis"))
        Assert.False(v.ExisteElementoEnDataSet(ds, "Otra", "K", "zz"))
        ' The value comes from the first row that matches, here Ana of the two Id 3 rows. A value
        ' with no match returns "--".
        Assert.Equal("Ana", v.RetornaValorEnDataSet(ds, "Clientes", "Id", "3", "Nombre"))
        Assert.Equal("uno", v.RetornaValorEnDataSet(ds, "1", "K", "a", "V"))
        Assert.Equal("--", v.RetornaValorEnDataSet(ds, "Otra", "K", "zz", "K"))
    End Sub

    <Fact>
    Public Sub PatronesDeCorreoUrlCaracteresYRFC()
        ' The cases show that an email needs a dotted domain and a URL needs a scheme. Accented
        ' letters and digits are accepted, but a space is rejected. An RFC is accepted as four
        ' letters plus six digits, or three letters plus six digits plus three characters, and
        ' rejected as two letters or with a two-character suffix.
        Assert.True(v.Valida_Email("ventas.mx@empresa.com.mx"))
        Assert.False(v.Valida_Email("ventas@empresa"))
        Assert.True(v.Valida_Url("https://www.sat.gob.mx/consulta?id=1"))
        Assert.False(v.Valida_Url("www.sat.gob.mx"))
        Assert.True(v.Valida_CaracteresEspeciales("AñoÁrbol2024"))
        Assert.False(v.Valida_CaracteresEspeciales("año 2024"))
        Assert.True(v.Valida_RFC("PELJ850315"))
        Assert.True(v.Valida_RFC("ABC850315XY1"))
        Assert.False(v.Valida_RFC("PE850315"))
        Assert.False(v.Valida_RFC("PELJ850315AB"))
    End Sub

    <Fact>
    Public Sub FechasValidas()
        ' Days are checked against the real calendar, so 29 February passes only in a leap year. A
        ' non-digit or an empty day is rejected.
        Assert.True(v.ValidaFecha("29", "02", "2024"))
        Assert.False(v.ValidaFecha("29", "02", "2023"))
        Assert.False(v.ValidaFecha("1o", "02", "2024"))
        Assert.False(v.ValidaFecha("", "02", "2024"))
        ' The single-date form reads day/month/year, so a month of 31 fails.
        Assert.Equal({"1", "OK"}, v.Valida_Fechas("31/12/2024").Take(2))
        Assert.Equal({"0", "Formato de Fecha Incorrecta"}, v.Valida_Fechas("12/31/2024").Take(2))
    End Sub

    <Theory>
    <InlineData("15/03/2024", "16/03/2024", False, "1", "OK")>
    <InlineData("31/02/2024", "16/03/2024", False, "0", "Formato de la Primera Fecha Incorrecta")>
    <InlineData("15/03/2024", "32/03/2024", False, "-1", "Formato de la Segunda Fecha Incorrecta")>
    <InlineData("16/03/2024", "15/03/2024", True, "-2", "Primera Fecha es mayor a la Segunda Fecha")>
    <InlineData("15/03/2024", "15/03/2024", False, "-3", "Fecha iguales ")>
    <InlineData("15/03/2024", "15/03/2024", True, "1", "OK")>
    Public Sub ComparacionDeFechas(ByVal sIni As String, ByVal sFin As String, ByVal bIgualdad As Boolean, ByVal sEstado As String, ByVal sMensaje As String)
        ' The codes are 0 for a bad first date, -1 for a bad second date, -2 when the first date
        ' is later, and -3 for equal dates. With bIgualdad True, equal dates are "OK", while a
        ' later first date is still -2.
        Assert.Equal({sEstado, sMensaje}, v.Valida_Fechas(sIni, sFin, bIgualdad).Take(2))
    End Sub

    <Theory>
    <InlineData("08:30", "--", "1", "OK")>
    <InlineData("25:00", "--", "0", "Formato de Hora Incorrecta")>
    <InlineData("8 y media", "09:00", "0", "Formato de la Primera Hora Incorrecta")>
    <InlineData("08:30", "09:61", "-1", "Formato de la Segunda Hora Incorrecta")>
    <InlineData("18:30", "09:00", "-2", "Primera Hora es mayor a la Segunda Hora")>
    <InlineData("09:00", "09:00", "-3", "Horas iguales ")>
    <InlineData("08:30", "17:00", "1", "OK")>
    Public Sub ComparacionDeHoras(ByVal sIni As String, ByVal sFin As String, ByVal sEstado As String, ByVal sMensaje As String)
        ' The "--" placeholder in the theory data selects the one-argument overload. Hours above
        ' 23 and minutes above 59 are rejected.
        Dim sResultado As String() = If(sFin = "--", v.Valida_Horas(sIni), v.Valida_Horas(sIni, sFin, False))
        Assert.Equal({sEstado, sMensaje}, sResultado.Take(2))
    End Sub
End Class
