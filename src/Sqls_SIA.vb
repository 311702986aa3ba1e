''' <summary>
''' Runs SQL over OleDb against the connection string from GetConexEvtato, one method for statements
''' with no result set and one that returns rows in a DataSet. Both bind the ParamArray values as
''' positional "?" parameters, in the order given.
''' </summary>
Public Class Sqls_SIA
    ' Los valores de la sentencia van en Parametros, en el orden de sus signos "?".
    Public Function QueryActualizacion(ByVal Query As String, ByVal ParamArray Parametros() As Object)
        Dim SqlQueryCliente As New MyClsConnection.DBcomponent.DBClassConex

        Dim Conn As New OleDb.OleDbConnection(SqlQueryCliente.GetConexEvtato)
        Dim Cmd As OleDb.OleDbCommand
        Conn.Open()
        Cmd = New OleDb.OleDbCommand(Query, Conn)
        For Each Parametro As Object In Parametros
            ' OleDb matches parameters by position, not name, so every one can share the name "?".
            Cmd.Parameters.AddWithValue("?", Parametro)
        Next
        Try
            Cmd.ExecuteNonQuery()
        Finally
            Conn.Close()
        End Try

    End Function
    Public Function QuerySeleccion(ByVal dm_str_SqlQuery As String, ByVal ParamArray Parametros() As Object) As DataSet
        Dim MyDataSet As New DataSet("MiDataSet")
        Dim SqlQueryCliente As New MyClsConnection.DBcomponent.DBClassConex

        Dim Conn As New OleDb.OleDbConnection(SqlQueryCliente.GetConexEvtato)
        Dim MyDataAdapter As OleDb.OleDbDataAdapter

        MyDataAdapter = New OleDb.OleDbDataAdapter(dm_str_SqlQuery, Conn)
        For Each Parametro As Object In Parametros
            MyDataAdapter.SelectCommand.Parameters.AddWithValue("?", Parametro)
        Next

        ' Fill opens and closes the still-closed connection itself, and the rows land in a table
        ' named "DataSet".
        MyDataAdapter.Fill(MyDataSet, "DataSet")

        Return (MyDataSet)
    End Function
End Class
