Namespace Global.MyClsConnection.DBcomponent

    ''' Cadena de conexión OLE DB a la base del SIA, tomada del archivo de configuración de la
    ''' aplicación (appSettings, llave "ConexEvtato").
    Public Class DBClassConex

        Public Function GetConexEvtato() As String
            Return System.Configuration.ConfigurationManager.AppSettings("ConexEvtato")
        End Function

    End Class

End Namespace
