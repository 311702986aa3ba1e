Public Class Sqls_SIA
    Public Function QueryActualizacion(ByVal Query As String)
        Dim MyDataSet As New DataSet
        Dim SqlQueryCliente As New MyClsConnection.DBcomponent.DBClassConex

        Dim Conn As New OleDb.OleDbConnection(SqlQueryCliente.GetConexEvtato)
        Dim Cmd As OleDb.OleDbCommand
        Dim MyDataAdapter As OleDb.OleDbDataAdapter
        Dim varQueryInDB As String
        varQueryInDB = Query
        Conn.Open()
        Cmd = New OleDb.OleDbCommand(varQueryInDB, Conn)
        Cmd.ExecuteNonQuery()
        Conn.Close()

    End Function
    Public Function QuerySeleccion(ByVal dm_str_SqlQuery As String) As DataSet
        Dim MyDataSet As New DataSet("MiDataSet")
        Dim SqlQueryCliente As New MyClsConnection.DBcomponent.DBClassConex

        Dim Conn As New OleDb.OleDbConnection(SqlQueryCliente.GetConexEvtato)
        Dim MyDataAdapter As OleDb.OleDbDataAdapter

        MyDataAdapter = New OleDb.OleDbDataAdapter()

        MyDataAdapter = New OleDb.OleDbDataAdapter(dm_str_SqlQuery, Conn)

        MyDataAdapter.Fill(MyDataSet, "DataSet")

        Return (MyDataSet)
    End Function
End Class
