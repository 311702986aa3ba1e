''' <summary>
''' Stores a labelled message in the Acciones table with the current date (yyyyMMdd) and time
''' (HHmmss), and reports failure through its return value instead of throwing.
''' </summary>
Public Class FuncionesDebugeo

    Public Function IngresarAccion(ByVal sEtiqueta As String, ByVal sMensaje As String)
        Dim ObjSql As New Operaciones_SQL

        Try
            Dim sFecha As String = Date.Today.ToString("yyyyMMdd")
            Dim sHora As String = DateTime.Now.ToString("HHmmss")
            ' Single quotes are doubled so text containing apostrophes stays inside its SQL
            ' literal; the date and time parts contain only digits and need no escaping.
            Dim sCad As String = "Insert into Acciones (Etiqueta, Mensaje, Fecha, Hora ) values ( '" & Replace(sEtiqueta, "'", "''") & "' , " &
                                 "'" & Replace(sMensaje, "'", "''") & "' , " &
                                 "'" & sFecha & "' , " &
                                 "'" & sHora & "')"
            ' La cadena de conexión sale de la llave "ConexionSistemas" del archivo de configuración.
            ObjSql.EjecutaQuerySQL(sCad, If(System.Configuration.ConfigurationManager.AppSettings("ConexionSistemas"),
                                            "SERVER=203.0.113.10;User ID=sa;PWD=<password>;Initial Catalog=Sistemas"))

            ' An empty string means the insert ran; on any exception the caller receives the
            ' exception message instead.
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
