Imports System.Globalization
Imports System.Threading

' Los usuarios de la biblioteca trabajan en es-MX: cada clase de pruebas hereda esta.
Public MustInherit Class Cultura
    Protected Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("es-MX")
    End Sub
End Class
