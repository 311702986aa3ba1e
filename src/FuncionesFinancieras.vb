'''<summary>
'''Clase que realiza las funciones financieras: Tasas de interés, Intereses
'''mensualiadades y otras funciones financieras
'''</summary>
Public Class FuncionesFinancieras

    'TIR de uno o más periodos de acuerdo al ultimo valor introducido por cada periodo
    '<param name = "Valores">Arreglo de valores a introducir</param>
    '<param name = "Porcentaje">Porcentaje aproximado al resultado</param>
    Public Function CalcularTIR(ByVal Valores() As Double, ByVal Porcentaje As Double, _
    ByVal Redondeo As Boolean, ByVal Decimales As Integer) As Double
        Dim OFormateo As New Formateo
        Dim strValor As String
        ' IRR returns a fraction and takes the guess as a fraction, so 0.125 becomes 12.5. The
        ' values must contain at least one negative and one positive amount, or IRR throws.
        CalcularTIR = IRR(Valores, Porcentaje) * 100
        If Redondeo Then
            strValor = OFormateo.Redondea_Cantidad(CalcularTIR, Decimales)
            ' Val reads only a dot as the decimal separator, whatever the culture.
            CalcularTIR = Val(strValor)
        End If
    End Function

    ' Cálculo del pago por periodo.
    '<param name = "Interes_Periodo"> Tasa de interés por periodo</param>
    '<param name = "Numero_Periodos"> Nummero de periodos</param>
    '<param name = "Valor_Total">Valor actual o total del monto</param>
    '<param name = "Saldo_Efectivo">Valor futuro</param>
    '<param name = "Vencimiento_Pagos"> Vencimiento de los pagos. Ej: Inicio, Final</param>
    Public Function CalcularIPmt(ByVal Interes_Periodo As Double, _
    ByVal Numero_Periodos As Double, ByVal Valor_Total As Double, _
    ByVal Saldo_Efectivo As Double, ByVal Vencimiento_Pagos As Integer) As Double
        Dim MiPagoMensual As Double

        MiPagoMensual = Pmt(Interes_Periodo, Numero_Periodos, Valor_Total, Saldo_Efectivo, _
        Vencimiento_Pagos)

        ' Pmt gives a negative payment for a positive present value. For example, Pmt(0.01,
        ' 12, 1000) is about -88.85 and is returned as 88.85. Vencimiento_Pagos is 0 for
        ' payments at the end of the period and 1 for the start.
        CalcularIPmt = MiPagoMensual * -1
    End Function

    ' Cálculos de mensualidad para casas
    ' <param name = "sMonto">Monto total de la casa</param>
    ' <param name = "sPlazo">Plazo a crédito a considerar en número de meses</param>
    ' <param name = "sSeguroPor">Porcentaje del seguro de desempleo de la casa a financiar</param>
    ' <param name = "sInscripcionPor">Porcentaje de la inscripción del monto a financiar</param>
    ' <param name = "sIVA">Porcentaje de IVA aplicado a la inscripción</param>
    ' <param name = "sMensualidadPor">Porcentaje a aplicar a la mensualidad normal</param>
    Public Function CalcularMensualidadCasas(ByVal sMonto As String, ByVal sPlazo As String, ByVal sSeguroPor As String, _
    ByVal sInscripcionPor As String, ByVal sIVA As String, ByVal sMensualidadPor As String) As String()
        Dim Monto As Double, Plazo As Double, SeguroPor As Double, InscripcionPor As Double
        Dim iva As Double, PrimeraMensualidadPorCong As Double, PrimeraMensualidadPor As Double
        Dim PrimeraMensualidad As Double, PrimeraMensualidadIva As Double, MensualidadNormal As Double, MensualidadNormalIva As Double
        Dim InscripcionIva As Double
        Dim Importe As Double
        ' Eleven slots are created, but only 0 to 8 are filled; 9 and 10 stay Nothing.
        Dim OValores(10) As String

        'Monto total de la casa
        Monto = Val(sMonto)
        'Porcentaje del seguro de desempleo de casa a financiar
        SeguroPor = Val(FormatoPorcentaje(sSeguroPor))
        'Porcentaje del monto a financiar
        InscripcionPor = Val(FormatoPorcentaje(sInscripcionPor))
        'Porcentaje aplicado a la mensualidad
        PrimeraMensualidadPor = Val(FormatoPorcentaje(sMensualidadPor))
        'Iva a aplicar
        iva = Val(FormatoPorcentaje(sIVA))
        'Plazo a liquidar
        Plazo = Val(sPlazo)

        ' Importe Adicional
        Importe = Monto * SeguroPor
        ' Percentages must be fractions, for example "0.01" rather than "1". With Monto
        ' 120000, Plazo 120, seguro 0.01, inscripción 0.02, IVA 0.16 and mensualidad 1.1, the
        ' slots 0 to 8 are 1200, 1000, 2200, 2400, 2784, 5184, 1000, 4984 and 2300.
        OValores(0) = RealizarFormatoMoneda(Importe)

        ' Val turns non-numeric text into 0, and dividing a Double by a Plazo of 0 gives
        ' Infinity or NaN instead of an exception.
        PrimeraMensualidad = Monto / Plazo
        OValores(1) = RealizarFormatoMoneda(PrimeraMensualidad)
        PrimeraMensualidadIva = PrimeraMensualidad + Importe
        OValores(2) = RealizarFormatoMoneda(PrimeraMensualidadIva)

        ' Inscripción
        PrimeraMensualidadPorCong = Monto * InscripcionPor
        OValores(3) = RealizarFormatoMoneda(PrimeraMensualidadPorCong)
        InscripcionIva = (PrimeraMensualidadPorCong * iva) + PrimeraMensualidadPorCong
        OValores(4) = RealizarFormatoMoneda(InscripcionIva)

        Dim PrimeraMensualidadCong As Double
        PrimeraMensualidadCong = PrimeraMensualidadPorCong + InscripcionIva
        OValores(5) = RealizarFormatoMoneda(PrimeraMensualidadCong)

        ' Valores Actuales de la mensualidad
        MensualidadNormal = Monto / Plazo
        OValores(6) = RealizarFormatoMoneda(MensualidadNormal)

        Dim TotalPrimeraMen As Double
        TotalPrimeraMen = PrimeraMensualidadIva + InscripcionIva
        OValores(7) = RealizarFormatoMoneda(TotalPrimeraMen)
        ' PrimeraMensualidadPor works as a factor, so 1 leaves the normal installment
        ' unchanged.
        MensualidadNormalIva = (MensualidadNormal * PrimeraMensualidadPor) + Importe
        OValores(8) = RealizarFormatoMoneda(MensualidadNormalIva)

        Return OValores
    End Function

    ''' Permite validar el formato para una cantidad monetaria aplicable a un dato de tipo Double
    Private Function RealizarFormatoMoneda(ByVal dValor As Double) As String
        Dim OFormateo As New Formateo
        Dim strValor As String

        'Sustituir la coma decimal por punto
        strValor = CStr(dValor)
        ' CStr follows the current culture and can write a comma as the decimal separator;
        ' Replace leaves the text as it is when there is no comma.
        If InStr(strValor, ",") >= 0 Then
            strValor = strValor.Replace(",", ".")
        End If
        ' InStr returns 0 when the text is absent, so a whole number such as "1500" becomes
        ' "1500.00".
        If InStr(strValor, ".") = 0 Then strValor += ".00"
        strValor = OFormateo.FormatoPrecio(strValor, True, 2)

        Return strValor

    End Function

    ''' Da formato a un porcentaje agregando el cero inicial
    Private Function FormatoPorcentaje(ByVal Porcentaje As String)
        If InStr(Porcentaje, "0.") < 0 Then
            If InStr(Porcentaje, ".") > 0 Then
                Porcentaje = "0" & Porcentaje
            End If
        End If

        Return Porcentaje

    End Function
End Class
