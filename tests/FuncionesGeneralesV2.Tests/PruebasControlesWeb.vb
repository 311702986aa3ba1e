Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasControlesWeb
    Inherits Cultura

    Private ReadOnly c As New CargarDDL

    ''' <summary>
    ''' Turns the list into "Text=Value" pairs joined by commas, so one assertion checks the whole
    ''' list and Split(",") picks out a single item by position.
    ''' </summary>
    Private Shared Function Textos(ByVal ddl As DropDownList) As String
        Return String.Join(",", ddl.Items.Cast(Of ListItem).Select(Function(i) i.Text & "=" & i.Value))
    End Function

    Private Shared Function Columna(ByVal sTitulo As String, ByVal sOrden As String, ByVal bVisible As Boolean) As BoundColumn
        Dim col As New BoundColumn
        col.HeaderText = sTitulo : col.SortExpression = sOrden : col.Visible = bVisible
        Return col
    End Function

    <Fact>
    Public Sub CamposDeBusquedaDelGrid()
        ' Of the five columns, only the first and last are expected to survive. The hidden column,
        ' the one with an empty header and the one with an empty sort expression are all left out.
        Dim dg As New DataGrid
        dg.Columns.Add(Columna("Nombre", "Nombre", True))
        dg.Columns.Add(Columna("Oculta", "Id", False))
        dg.Columns.Add(Columna("", "Alta", True))
        dg.Columns.Add(Columna("Sin orden", "", True))
        dg.Columns.Add(Columna("Alta", "Alta", True))
        Dim ddl As New DropDownList
        ddl.Items.Add("viejo")
        c.LlenarDDLParaBuscar(ddl, dg)
        Assert.Equal("--Todos--=--Todos--,Nombre=Nombre,Alta=Alta", Textos(ddl))
    End Sub

    <Fact>
    Public Sub ListasDeMinutosDiasMesesYAnios()
        ' The expected list has 61 items: minutes 01 to 60 with the " Minutos" suffix, then the
        ' title last with Value "0". With both flags False, item 59 is just "60".
        Dim ddl As DropDownList = c.LlenarDDL_Minuto(New DropDownList, True, True, "Minuto")
        Assert.Equal(61, ddl.Items.Count)
        Assert.Equal("01 Minutos=01 Minutos", Textos(ddl).Split(","c)(0))
        Assert.Equal("Minuto=0", Textos(ddl).Split(","c)(60))
        Assert.Equal("60", c.LlenarDDL_Minuto(New DropDownList, False, False, "").Items(59).Text)
        ' Days come out as 31 zero-padded pairs; for example, item 8 is "09=09".
        ddl = c.LlenarDDL_Dia(New DropDownList, False, "")
        Assert.Equal(31, ddl.Items.Count)
        Assert.Equal("09=09", Textos(ddl).Split(","c)(8))
        ' Month i is taken from a list filled with format i. For example, i = 3 picks item 2 of
        ' the format 3 list, "MAR=03". The Value stays two digits in every format.
        Assert.Equal("01=01,Feb=02,MAR=03,Abril=04,MAYO=05", String.Join(",", Enumerable.Range(1, 5).Select(
            Function(i) Textos(c.LlenarDDL_Mes(New DropDownList, i, False, "")).Split(","c)(i - 1))))
        ' Starting two years back, the list is expected to run to next year (four years) and then
        ' the "Año" title with Value "0".
        ddl = c.LlenarDDL_Anio(New DropDownList, Date.Today.Year - 2, 1, True, "Año")
        Assert.Equal(String.Join(",", Enumerable.Range(Date.Today.Year - 2, 4).Select(Function(a) a & "=" & a)) & ",Año=0", Textos(ddl))
        ' A start year after the current year gives only a warning item with Value 0.
        Assert.Equal("Año Inicial supera la Fecha actual=0", Textos(c.LlenarDDL_Anio(New DropDownList, Date.Today.Year + 1, 1, False, "")))
    End Sub

    <Fact>
    Public Sub ListasDeHoras()
        ' 24-hour mode: 48 half-hour steps from 00:00 to 23:30, each with Value hhmm.
        Dim militar As String() = Textos(c.LlenarDDL_Horas(New DropDownList, True, True, True, False, "")).Split(","c)
        Assert.Equal(48, militar.Length)
        Assert.Equal({"00:00 Horas=0000", "00:30 Horas=0030"}, militar.Take(2))
        Assert.Equal("23:30 Horas=2330", militar(47))
        ' In AM/PM mode the Value stays in 24-hour form: index 25 is 13:30, shown as "01:30 PM".
        ' Index 21 holding 11:30 means this list starts at 01:00, so 23:30 is index 45 and the
        ' title sits at index 46.
        Dim ampm As String() = Textos(c.LlenarDDL_Horas(New DropDownList, False, True, True, True, "Hora")).Split(","c)
        Assert.Equal({"11:30 AM=1130", "12:00 PM=1200", "12:30 PM=1230"}, ampm.Skip(21).Take(3))
        Assert.Equal("01:30 PM=1330", ampm(25))
        Assert.Equal("Hora=0", ampm(46))
        ' With every flag False, only whole hours 01 to 12 are expected, with no title; index 10
        ' is "11".
        Dim sinTitulo As String() = Textos(c.LlenarDDL_Horas(New DropDownList, False, False, False, False, "")).Split(","c)
        Assert.Equal(12, sinTitulo.Length)
        Assert.Equal("11=11", sinTitulo(10))
    End Sub

    ' Bajo Mono el constructor de Page cambia el sistema de configuración del dominio (el
    ' App.config deja de leerse), así que la página se arma en un dominio propio.
    <Fact>
    Public Sub EntradasDeLaPaginaActivadasYDesactivadas()
        ' The domain reuses the current setup so it can load this assembly. PaginaDePrueba derives
        ' from MarshalByRefObject, so the call runs inside the new domain, and the domain is
        ' unloaded even if an assertion fails.
        Dim dominio As AppDomain = AppDomain.CreateDomain("Pagina", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Dim prueba As PaginaDePrueba = dominio.CreateInstanceAndUnwrap(GetType(PaginaDePrueba).Assembly.FullName, GetType(PaginaDePrueba).FullName)
            ' After disabling, the TextBox, DropDownList, CheckBox and the TextBox inside the
            ' Panel are expected to be disabled, while the Button and the Panel stay enabled.
            ' Enabling restores the first four.
            Assert.Equal("False False False False True True|True True True True", prueba.Activar())
        Finally
            AppDomain.Unload(dominio)
        End Try
    End Sub

    <Fact>
    Public Sub BusquedaEnElGrid()
        Dim ds As DataSet = Clientes()
        Dim dg As New DataGrid
        Dim f As New FuncionesConObjetos
        ' "an" matches anywhere in the name and ignores case, so it finds Ana, Juan and Mariana
        ' but not Luis.
        Assert.Equal("", f.BuscarInformacion(ds, "Clientes", dg, "an", "Nombre"))
        ' dv is read only once; the counts checked after later searches mean each search filters
        ' this same DataView again.
        Dim dv As DataView = dg.DataSource
        Assert.Equal({"Ana", "Juan", "Mariana"}, dv.Cast(Of DataRowView).Select(Function(r) CStr(r("Nombre"))))
        ' The table is named by its index "0". "$3.00" on a numeric column is accepted as 3, which
        ' matches the two rows with Id 3.
        Assert.Equal("", f.BuscarInformacion(ds, "0", dg, "$3.00", "Id"))
        Assert.Equal(2, dv.Count)
        ' The computed column holds Id * 2, so searching for 6 finds the two Id 3 rows.
        ds.Tables(0).Columns.Add("Doble", GetType(Long), "Id * 2")
        Assert.Equal("", f.BuscarInformacion(ds, "0", dg, "6", "Doble"))
        Assert.Equal(2, dv.Count)
        ' The date is read as dd/MM/yyyy under es-MX and matches the two rows created on
        ' 15/03/2024.
        Assert.Equal("", f.BuscarInformacion(ds, "0", dg, "15/03/2024", "Alta"))
        Assert.Equal(2, dv.Count)
        Assert.Equal("", f.BuscarInformacion(ds, "0", dg, "", "--Todos--"))
        Assert.Equal(4, dv.Count)
        ' These lines cover a non-number in a numeric column, an impossible date (31 February) and
        ' a DataSet with no tables, each returning a message instead of filtering.
        Assert.Equal("Debe Ingresar un valor númerico", f.BuscarInformacion(ds, "0", dg, "tres", "Id"))
        Assert.Equal("Debe Ingresar una Fecha Valida", f.BuscarInformacion(ds, "0", dg, "31/02/2024", "Alta"))
        Assert.Equal("No hay Datos", f.BuscarInformacion(New DataSet, "0", dg, "an", "Nombre"))
    End Sub
End Class

Public Class PaginaDePrueba
    Inherits MarshalByRefObject

    ' Estado Enabled de TextBox, DropDownList, CheckBox, el TextBox de un Panel, Button y Panel, tras
    ' desactivar, y de los cuatro primeros tras activar.
    Public Function Activar() As String
        Dim pagina As New Page
        Dim forma As New HtmlForm
        Dim txt As New TextBox, ddl As New DropDownList, chk As New CheckBox, btn As New Button
        Dim pnl As New Panel, txtPanel As New TextBox
        pnl.Controls.Add(txtPanel)
        For Each control As Control In {txt, ddl, chk, btn, pnl}
            forma.Controls.Add(control)
        Next
        pagina.Controls.Add(New LiteralControl("<html>"))
        pagina.Controls.Add(forma)
        Dim f As New Formularios
        f.ActivarDesactivarObjetosEnPagina(pagina, False)
        Dim sDesactivado As String = String.Join(" ", txt.Enabled, ddl.Enabled, chk.Enabled, txtPanel.Enabled, btn.Enabled, pnl.Enabled)
        f.ActivarDesactivarObjetosEnPagina(pagina, True)
        Return sDesactivado & "|" & String.Join(" ", txt.Enabled, ddl.Enabled, chk.Enabled, txtPanel.Enabled)
    End Function
End Class
