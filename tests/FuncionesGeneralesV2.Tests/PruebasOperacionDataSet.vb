Imports System.Web.UI.WebControls
Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasOperacionDataSet
    Inherits Cultura

    Private ReadOnly o As New OperacionDataSet

    ''' <summary>
    ''' Each row is typed Object, so r("Id") is resolved late. A DBNull Id becomes an empty piece,
    ''' which is why some expected strings begin with a comma.
    ''' </summary>
    Private Shared Function Ids(ByVal tabla As IEnumerable) As String
        Return String.Join(",", tabla.Cast(Of Object).Select(Function(r) r("Id").ToString))
    End Function

    <Fact>
    Public Sub TablaVaciada()
        ' The index 0 chooses the table to empty, and the second table must keep its single row.
        Dim ds As DataSet = o.LimpiarDataSet(Clientes(), 0)
        Assert.Equal(0, ds.Tables(0).Rows.Count)
        Assert.Equal(1, ds.Tables(1).Rows.Count)
    End Sub

    <Fact>
    Public Sub SoloLosRenglonesSeleccionados()
        Dim ds As DataSet = Clientes()
        Dim tabla As DataTable = ds.Tables(0)
        ' The same DataSet and the same DataTable instance must come back, and that table is left
        ' holding only its two rows with Id 3.
        Assert.Same(ds, o.ImportarSeleccionadosDeDataSet(ds, "Clientes", "3", "Id"))
        Assert.Same(tabla, ds.Tables(0))
        Assert.Equal("3,3", Ids(tabla.Rows))
        ' The table is named by its index as text, and a text value is written with SQL-style
        ' quotes.
        Assert.Equal("Luis", o.ImportarSeleccionadosDeDataSet(Clientes(), "0", "'Luis'", "Nombre").Tables(0).Rows(0)("Nombre"))
        ' A table name that does not exist leaves all four rows untouched.
        Assert.Equal(4, o.ImportarSeleccionadosDeDataSet(Clientes(), "NoExiste", "3", "Id").Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub SinRepetidos()
        Dim dsNulos As DataSet = Clientes()
        dsNulos.Tables(0).Rows.Add(DBNull.Value, "Nulo")
        dsNulos.Tables(0).Rows.Add(DBNull.Value, "Otro")
        ' The expected Ids show one row per Id, sorted, with the two null-Id rows reduced to one
        ' that sorts first. The Id 3 row that remains is the one named Ana.
        Dim ds As DataSet = o.FiltradoNoRepetidosEnDataSet(dsNulos, "Clientes", "Id")
        Assert.Equal(",1,2,3", Ids(ds.Tables(0).Rows))
        Assert.Equal("Ana", ds.Tables(0).Rows(3)("Nombre"))
    End Sub

    <Fact>
    Public Sub OrdenParaElGrid()
        Dim ds As DataSet = Clientes()
        Dim dg As New DataGrid
        ' The sort expression reaches OrdenarEnDataSet through this grid attribute.
        dg.Attributes("SortExpr") = "Nombre DESC"
        Dim dv As DataView = o.OrdenarEnDataSet(ds, "0", dg)
        Assert.Same(dv, dg.DataSource)
        Assert.Equal("Mariana", dv(0)("Nombre"))
        ' A grid with no SortExpr leaves the view in table order, 3,1,3,2.
        Assert.Equal("3,1,3,2", Ids(o.OrdenarEnDataSet(Clientes(), "Clientes", New DataGrid)))
        ' False sorts descending and True ascending, and the table can be named or given by index
        ' text.
        Assert.Equal("3,3,2,1", Ids(o.OrdenaColumnaEnDataSet(ds, "Clientes", "Id", False)))
        Assert.Equal("1,2,3,3", Ids(o.OrdenaColumnaEnDataSet(ds, "0", "Id", True)))
    End Sub

    <Fact>
    Public Sub RenglonEliminado()
        Dim ds As DataSet = Clientes()
        ' The blank row at the top has a null Id.
        ds.Tables(0).Rows.InsertAt(ds.Tables(0).NewRow(), 0)
        ds = o.EliminarElementoEnDataSet(ds, "Clientes", "Id", "3")
        ' Only the first row with Id 3 is removed, and the second one (Mariana) stays at its
        ' position.
        Assert.Equal(",1,3,2", Ids(ds.Tables(0).Rows))
        Assert.Equal("Mariana", ds.Tables(0).Rows(2)("Nombre"))
        ' When no row has the value, all four rows remain.
        Assert.Equal(4, o.EliminarElementoEnDataSet(Clientes(), "0", "Id", "9").Tables(0).Rows.Count)
    End Sub
End Class
