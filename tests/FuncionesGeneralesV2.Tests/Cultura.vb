Imports System.Globalization
Imports System.Threading

' Los usuarios de la biblioteca trabajan en es-MX: cada clase de pruebas hereda esta.
Public MustInherit Class Cultura
    Protected Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("es-MX")
    End Sub

    ' Tabla 0 "Clientes" (Id, Nombre, Alta) con los Id 3, 1, 3, 2, y tabla 1 "Otra" (K, V) de un renglón.
    Protected Shared Function Clientes() As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("Clientes")
        t.Columns.Add("Id", GetType(Integer))
        t.Columns.Add("Nombre", GetType(String))
        t.Columns.Add("Alta", GetType(Date))
        t.Rows.Add(3, "Ana", #3/15/2024#)
        t.Rows.Add(1, "Juan", #1/2/2023#)
        t.Rows.Add(3, "Mariana", #3/15/2024#)
        t.Rows.Add(2, "Luis", #7/9/2022#)
        Dim otra As DataTable = ds.Tables.Add("Otra")
        otra.Columns.Add("K", GetType(String))
        otra.Columns.Add("V", GetType(String))
        otra.Rows.Add("a", "uno")
        Return ds
    End Function
End Class
