Imports System.Globalization
Imports System.Threading
Imports System.Web.UI.WebControls
Imports FuncionesGenerales_V2

' Un ejemplo corto: fecha e importe con letra, una validación y un DropDownList de meses.
Module Ejemplo

    Sub Main()
        ' Sets es-MX before any call, because the separators and Spanish month names in the output
        ' follow the thread culture, as the test classes do through Cultura.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
        Dim oFormateo As New Formateo
        Dim oEspecificas As New FuncionesEspecificas

        ' The date goes in as yyyyMMdd text; the tests show format 3 giving weekday, day, month
        ' name and year, and format 5 spelling the day and year out in words.
        Console.WriteLine("Fecha:       " & oFormateo.FormatoFecha("20241216", 3))
        Console.WriteLine("Con letra:   " & oFormateo.FormatoFecha("20241216", 5))
        Console.WriteLine("Importe:     " & oFormateo.FormatoPrecio("1850.75", True, 2))
        Console.WriteLine("Con letra:   " & oEspecificas.ConvierteMonedaASTexto(1850.75))
        Console.WriteLine("Correo 'ventas@empresa.com.mx' válido: " & New Validaciones().Valida_Email("ventas@empresa.com.mx"))

        ' Format 2 gives short month names such as Feb, and the loop prints each item as
        ' Value=Text.
        Dim ddlMeses As DropDownList = New CargarDDL().LlenarDDL_Mes(New DropDownList, 2, True, "--Mes--")
        Console.Write("Meses:      ")
        For Each oElemento As ListItem In ddlMeses.Items
            Console.Write(" " & oElemento.Value & "=" & oElemento.Text)
        Next
        Console.WriteLine()
    End Sub

End Module
