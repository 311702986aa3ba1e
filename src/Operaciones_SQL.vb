Imports System.Data.SqlClient

''' Clase para realizar las operaciones con la base de datos SQL
''' Esta clase es la encargada de realizar las peticiones a la base de datos.
Public Class Operaciones_SQL

    ''' Permite traer los datos de una tabla SQL deacuerdo al SQL enviado
    ''' como parámetro, y llena un DataSet para regresarlo
    Public Function TraeDataSetSQL(ByVal strSQL As String, ByVal strCadenaConexion As String) As DataSet

        ' A failed Open in AbrirConexionSql lands in the Catch below, and the Finally closes the
        ' connection on every path.
        Dim dtAdapter As SqlDataAdapter
        Dim oCmd As New SqlCommand
        Dim oDs As New DataSet, oConSql As SqlConnection
        Dim OValidaciones As New Validaciones

        Try
            'Se abre la coneción y se llena el dataset
            oConSql = AbrirConexionSql(strCadenaConexion)
            'Llena el oCmd con la sentencia SQL y la conexión sql
            oCmd = New SqlCommand(strSQL, oConSql)
            dtAdapter = New SqlDataAdapter(oCmd)
            dtAdapter.Fill(oDs)
            oConSql.Close()

            'Verifica la existencia de una llave de error y coloca el valor 0 si existe
            oDs = OValidaciones.VerificaExistenciaCampoError(oDs)
            Return oDs

        Catch ex As Exception
            ' Failures never raise an exception to the caller. They return a data set built
            ' with the flag "0" and the exception message, so callers must check the flag.
            Return OValidaciones.CreaDataSetError("0", ex.Message)
        Finally
            If oConSql IsNot Nothing Then oConSql.Close()
        End Try

    End Function

    ''' Devuelve el scalar al ejecutar cualquier sentencia SQL. Nota: Util para
    ''' obtener información que comienza con la palabra 'exists(<sentencia>)'
    Public Function EjecutaQuerySQL(ByVal strSQL As String, ByVal strCadenaConexion As String) As DataSet

        Dim oConSql As New SqlConnection, oCmd As New SqlCommand
        Dim iScalar As Integer = 0
        Dim OValidaciones As New Validaciones

        Try
            ' ExecuteScalar needs an open connection. If Open fails here, its own error is reported.
            oConSql = AbrirConexionSql(strCadenaConexion)
            oCmd = New SqlCommand(strSQL, oConSql)

            'Devuelve el valor Scalar como entero
            iScalar = Convert.ToInt32(oCmd.ExecuteScalar)
            oConSql.Close()
            ' Success uses the same data set shape as an error, with flag "1" and the scalar
            ' as text.
            Return OValidaciones.CreaDataSetError("1", iScalar.ToString)
        Catch ex As Exception
            Return OValidaciones.CreaDataSetError("0", ex.Message)
        Finally
            oConSql.Close()
        End Try

    End Function

    ''' Funcion que permite abrir una conexion a SQL Server
    Private Function AbrirConexionSql(ByVal sCadenaConexion As String) As SqlConnection
        Dim oConSql As New SqlConnection(sCadenaConexion)
        Try
            oConSql.Open()
        Catch ex As Exception
            ' The caller gets the Open error itself, not an unopened connection.
            Throw
        End Try
        Return oConSql
    End Function
End Class
