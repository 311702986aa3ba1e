''' <summary>
''' Groups independent helpers that share no state: amount-to-words conversion (Spanish through
''' arg.Num2Text.cNum2Text, English through NumeroEnLetras, which splits the integer part into
''' three-digit groups and passes them down through ObtenerCentenas, ObtenerDecenas and
''' ObtenerDigito), weekend-skipping and month-offset date helpers, interval counting, process
''' launching, polling and reading tables through Sqls_SIA, reading a value from a text file,
''' fixed-decimal string arithmetic, and building a code from a name and birth date. Each call
''' creates the helper objects it needs. Several methods report failure as their returned text
''' instead of throwing, so callers must inspect the result string.
''' </summary>
Public Class FuncionesEspecificas


    ''' <summary>
    ''' Produces the Spanish text of an amount with the cents as a two-digit fraction. For example,
    ''' 1234.5 becomes " 1234.5" through Str, so the cents are "5", padded to "50", and the integer
    ''' 1234 goes to Numero2Letra, giving "(&lt;WORDS&gt; PESOS 50/100 M.N.)".
    ''' </summary>
    Public Function ConvierteMonedaASTexto(ByVal Costo As Double) As String

        Dim ClassLetras As arg.Num2Text.cNum2Text
        ClassLetras = New arg.Num2Text.cNum2Text
        Dim str_Numero As String
        Dim Pos As Long
        Dim ImporteDecimales As String
        Dim ImporteEstring As String


        ' Format returns a string that is converted back into the Double, so the amount is rounded
        ' to two decimals before it is split.
        Costo = Format(Costo, "0.00")
        ' Str always uses a period and puts a leading space before non-negative values, so the
        ' period search below does not depend on regional settings.
        str_Numero = Str(Costo)

        Pos = InStr(1, str_Numero, ".", 0)

        ' A whole amount has no period after Str; ImporteDecimales then stays unset, Val gives 0,
        ' and the cents print as "00".
        If Pos > 0 Then
            ImporteDecimales = Mid(str_Numero, Pos + 1, Len(str_Numero) - Pos)
            str_Numero = Mid(str_Numero, 1, Pos - 1)
            Costo = Val(str_Numero)
            ' Str drops trailing zeros, so .5 arrives as "5" and must be padded to read as 50
            ' cents rather than 5.
            If Len(ImporteDecimales) = 1 Then
                ImporteDecimales = ImporteDecimales & "0"
            End If
        End If

        ImporteEstring = ClassLetras.Numero2Letra(Str(Costo), 0, 2, "", "", 0, 1)
        ImporteEstring = "(" & UCase(ImporteEstring) & " PESOS " & Format(Val(ImporteDecimales), "00") & "/100 M.N.)"

        Return ImporteEstring

    End Function

    ''' <summary>
    ''' Same rounding, split and conversion as ConvierteMonedaASTexto; only the final text differs,
    ''' with no parentheses and MEXICANOS in place of M.N.
    ''' </summary>
    Public Function ConvierteMonedaASTexto_MEXICANO(ByVal Costo As Double) As String

        Dim ClassLetras As arg.Num2Text.cNum2Text
        ClassLetras = New arg.Num2Text.cNum2Text
        Dim str_Numero As String
        Dim Pos As Long
        Dim ImporteDecimales As String
        Dim ImporteEstring As String


        Costo = Format(Costo, "0.00")
        str_Numero = Str(Costo)

        Pos = InStr(1, str_Numero, ".", 0)

        If Pos > 0 Then
            ImporteDecimales = Mid(str_Numero, Pos + 1, Len(str_Numero) - Pos)
            str_Numero = Mid(str_Numero, 1, Pos - 1)
            Costo = Val(str_Numero)
            If Len(ImporteDecimales) = 1 Then
                ImporteDecimales = ImporteDecimales & "0"
            End If
        End If

        ImporteEstring = ClassLetras.Numero2Letra(Str(Costo), 0, 2, "", "", 0, 1)
        ImporteEstring = UCase(ImporteEstring) & " PESOS " & Format(Val(ImporteDecimales), "00") & "/100 MEXICANOS"

        Return ImporteEstring

    End Function

    ''' <summary>
    ''' Delegates to NumeroEnLetras and upper-cases the result; SiDecimal decides whether the cents
    ''' phrase is included.
    ''' </summary>
    Public Function ConvierteMonedaASTextoUSA(ByVal Costo As Double, ByVal SiDecimal As Boolean) As String


        Dim ImporteEstring As String

        ImporteEstring = NumeroEnLetras(Costo, SiDecimal)

        Return ImporteEstring.ToUpper

    End Function

    ''' <summary>
    ''' Uses the same rounding and split as the currency methods but returns only the integer part
    ''' in words; the computed decimals are not part of the result.
    ''' </summary>
    Public Function ConvierteNumeroASTexto(ByVal db_Numero As Double) As String

        Dim ClassLetras As arg.Num2Text.cNum2Text
        ClassLetras = New arg.Num2Text.cNum2Text
        Dim str_Numero As String
        Dim Pos As Long
        Dim ImporteDecimales As String
        Dim ImporteEstring As String

        db_Numero = Format(db_Numero, "0.00")
        str_Numero = Str(db_Numero)

        Pos = InStr(1, str_Numero, ".", 0)

        If Pos > 0 Then
            ImporteDecimales = Mid(str_Numero, Pos + 1, Len(str_Numero) - Pos)
            str_Numero = Mid(str_Numero, 1, Pos - 1)
            db_Numero = Val(str_Numero)
            If Len(ImporteDecimales) = 1 Then
                ImporteDecimales = ImporteDecimales & "0"
            End If
        End If

        ImporteEstring = ClassLetras.Numero2Letra(Str(db_Numero), 0, 2, "", "", 0, 1)

        Return ImporteEstring

    End Function

    ''' <summary>
    ''' Moves a weekend date forward to Monday: Saturday gains two days, Sunday one, and other days
    ''' come back unchanged. The text is parsed and returned using the current culture's date
    ''' format, and an unparseable date throws to the caller.
    ''' </summary>
    Public Function ProximoDiaHabil(ByVal str_Fecha_Validar As String) As String

        Dim datFecha_Mod As Date
        Dim DiaSemana As Integer
        Dim str_Fecha_DevolverV As String

        datFecha_Mod = str_Fecha_Validar
        DiaSemana = Weekday(CDate(str_Fecha_Validar))
        str_Fecha_DevolverV = datFecha_Mod
        Select Case DiaSemana
            Case vbSunday
                str_Fecha_DevolverV = DateAdd("d", 1, datFecha_Mod)
            Case vbSaturday
                str_Fecha_DevolverV = DateAdd("d", 2, datFecha_Mod)
        End Select
        Return str_Fecha_DevolverV
    End Function
    ''' <summary>
    ''' Returns the working day before the given date: it first steps back one day, then Sunday goes
    ''' back two more and Saturday one more, so a Monday input yields the previous Friday. Any
    ''' parsing failure returns "Fecha Invalida".
    ''' </summary>
    Public Function ProximoDiaHabilAnterior(ByVal str_Fecha_Validar As String) As String
        Dim datFecha_Mod As Date
        Dim DiaSemana As Integer
        Dim str_Fecha_DevolverV As String

        Try

            datFecha_Mod = str_Fecha_Validar
            datFecha_Mod = DateAdd("d", -1, datFecha_Mod)
            DiaSemana = Weekday(datFecha_Mod)
            str_Fecha_DevolverV = datFecha_Mod
            Select Case DiaSemana
                Case vbSunday
                    str_Fecha_DevolverV = DateAdd("d", -2, datFecha_Mod)
                Case vbSaturday
                    str_Fecha_DevolverV = DateAdd("d", -1, datFecha_Mod)
            End Select
            Return str_Fecha_DevolverV

        Catch ex As Exception
            Return "Fecha Invalida"
        End Try
    End Function

    Public Function ProximaFechaEnMeses(ByVal str_Fecha As String, ByVal str_NoMeses As String, ByVal int_TipoFormato As String) As String
        Dim datFechaDeTrabajo As Date
        Dim str_Fecha_Devolver As String
        Try
            datFechaDeTrabajo = CDate(str_Fecha)
            str_Fecha_Devolver = datFechaDeTrabajo

            ' Val reads only the leading numeric part of the month count, so non-numeric text adds
            ' 0 months. DateAdd clamps to the last valid day, so the 31st plus one month can land
            ' on the 28th, 29th or 30th.
            datFechaDeTrabajo = DateAdd(DateInterval.Month, Val(str_NoMeses), datFechaDeTrabajo)
            ' Format type 1 gives day/month/year, and type 2 gives the month name in the current
            ' culture followed by "de" and the year. Non-numeric text makes CDbl throw, and the
            ' caught message is returned.
            If CDbl(int_TipoFormato) = 1 Then
                str_Fecha_Devolver = Format(datFechaDeTrabajo, "dd/MM/yyyy")
            ElseIf CDbl(int_TipoFormato) = 2 Then
                str_Fecha_Devolver = Format(datFechaDeTrabajo, "MMMM") & " de " & Format(datFechaDeTrabajo, "yyyy")
            Else
                str_Fecha_Devolver = "Especifique Tipo de Formato"
            End If
            Return str_Fecha_Devolver
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Maps codes 1 to 7 to the DateDiff intervals for days, months, weeks, quarters, minutes,
    ''' hours and seconds, and returns the count as text. The result is negative when the end
    ''' precedes the start. Any other code, or an unparseable date, yields a message instead of a
    ''' number.
    ''' </summary>
    Public Function DiasTrancurridos(ByVal str_FechaHoraInicio As String, ByVal str_FechaHoraTermino As String, ByVal int_TipoDiferencia As Integer) As String
        Dim int_DiferenciaEnTiempo As Long
        Dim str_DiferenciaEnTiempoRespuesta As String
        Dim str_TipoDiferencia As String
        Dim datFechaInicio As Date
        Dim datFechaTermino As Date
        Try
            Select Case int_TipoDiferencia
                Case 1
                    str_TipoDiferencia = "d"
                Case 2
                    str_TipoDiferencia = "m"
                Case 3
                    str_TipoDiferencia = "w"
                Case 4
                    str_TipoDiferencia = "q"
                Case 5
                    str_TipoDiferencia = "n"
                Case 6
                    str_TipoDiferencia = "h"
                Case 7
                    str_TipoDiferencia = "s"
                Case Else
                    Return ("Especifique Tipo de Diferencia")
            End Select

            datFechaInicio = CDate(str_FechaHoraInicio)
            datFechaTermino = CDate(str_FechaHoraTermino)

            ' DateDiff counts interval boundaries crossed rather than elapsed full units, so going
            ' from the last day of a month to the first day of the next gives 1 for months. The
            ' week settings only affect the week interval.
            int_DiferenciaEnTiempo = DateDiff(str_TipoDiferencia, datFechaInicio, datFechaTermino, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            ' Str prefixes non-negative numbers with a space, which Trim removes.
            str_DiferenciaEnTiempoRespuesta = Trim(Str(int_DiferenciaEnTiempo))

            Return str_DiferenciaEnTiempoRespuesta
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Starts the executable with the given arguments without waiting for it to finish; an empty
    ''' return only means the start call did not throw.
    ''' </summary>
    Public Function Ejecuta_Programa_EXE(ByVal RutaEjecutable As String, ByVal PARAMETROS_Ejecucion As String) As String

        Dim psi As New System.Diagnostics.ProcessStartInfo()
        Dim Proceso As System.Diagnostics.Process

        Try
            With psi
                .FileName = RutaEjecutable
                .Arguments = PARAMETROS_Ejecucion
                .WindowStyle = ProcessWindowStyle.Maximized
                .CreateNoWindow = True
            End With


            Proceso = System.Diagnostics.Process.Start(psi)
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Polls SUBARCHIVO for the row keyed by company, user and EMB_ID, sleeping IntervaloTiempo
    ''' milliseconds between attempts. When the row appears, its Status and Descrip are returned and
    ''' the matching rows are deleted. After NumeroIntentos attempts without a row, it returns "0"
    ''' and "1001"; for example, 500 ms and 10 attempts wait about five seconds. At least one query
    ''' always runs.
    ''' </summary>
    Public Function VerificaTerminoPROCESO(ByVal p_Esquema As String, ByVal p_NoComp As String, ByVal p_Usuario As String, ByVal p_IdBase As String, ByVal IntervaloTiempo As Integer, ByVal NumeroIntentos As Integer) As String()

        Dim ds_Respuesta As New DataSet
        Dim objDatos As New Sqls_SIA
        Dim v_Query As String
        Dim ValidaDatos As New Validaciones
        Dim str_Resultados(2) As String
        Dim varitera As Integer
        Try

            ' El esquema no puede ir como parámetro: solo se acepta un nombre simple.
            If Not System.Text.RegularExpressions.Regex.IsMatch(p_Esquema, "^\w+$") Then Throw New ArgumentException("Esquema Invalido")
            varitera = 0


            While 1 = 1
                varitera = varitera + 1

                v_Query = "SELECT Status, Descrip " & _
                        " FROM " & p_Esquema & ".SUBARCHIVO where COMPAN=? AND USUARIO=?" & _
                        " AND EMB_ID=?"

                ' CDec throws on non-numeric company or EMB_ID text, which ends in the catch block
                ' returning "0" and the message.
                ds_Respuesta = objDatos.QuerySeleccion(v_Query, CDec(p_NoComp), p_Usuario, CDec(p_IdBase))

                If ValidaDatos.ExisteInfoEnDATASET(ds_Respuesta, 0) = True Then
                    str_Resultados(0) = ds_Respuesta.Tables(0).Rows(0).Item("Status")
                    str_Resultados(1) = ds_Respuesta.Tables(0).Rows(0).Item("Descrip")

                    ' The wait happens before the delete, so the row stays readable for one more
                    ' interval after it is first seen.
                    System.Threading.Thread.Sleep(IntervaloTiempo)

                    v_Query = "DELETE " & " FROM " & p_Esquema & ".SUBARCHIVO where COMPAN=? AND USUARIO=?" & _
                        " AND EMB_ID=?"
                    v_Query = objDatos.QueryActualizacion(v_Query, CDec(p_NoComp), p_Usuario, CDec(p_IdBase))
                    Exit While
                Else
                    System.Threading.Thread.Sleep(IntervaloTiempo)
                End If
                ' This is checked only after an attempt that did not find the row, because a found
                ' row leaves the loop above.
                If varitera >= NumeroIntentos Then
                    str_Resultados(0) = "0"
                    str_Resultados(1) = "1001"
                    Exit While
                End If
            End While


            Return str_Resultados
        Catch ex As Exception

            str_Resultados(0) = "0"
            str_Resultados(1) = ex.Message
            Return str_Resultados

        End Try

    End Function

    ''' <summary>
    ''' Returns the trimmed PAGEDIRECC of the first active (PAGESTS=1) PAGEPROY row for the company
    ''' and value. It returns an empty string when no row exists, and text starting with "Error: "
    ''' on failure, so callers can tell the three outcomes apart.
    ''' </summary>
    Public Function ExtraerURL_Retorno(ByVal p_Esquema As String, ByVal p_NoComp As String, ByVal Valor As String) As String
        Dim ds_Respuesta As DataSet
        Dim objDatos As New Sqls_SIA
        Dim v_Query As String
        Dim ValidaDatos As New Validaciones
        ds_Respuesta = New DataSet

        Try

            ' El esquema no puede ir como parámetro: solo se acepta un nombre simple.
            If Not System.Text.RegularExpressions.Regex.IsMatch(p_Esquema, "^\w+$") Then Throw New ArgumentException("Esquema Invalido")
            v_Query = "SELECT * " & " FROM " & p_Esquema & ".PAGEPROY " & _
                " where PAGENUMCOM=? AND PAGEVALOR=? AND PAGESTS=1"
            ds_Respuesta = objDatos.QuerySeleccion(v_Query, CDec(p_NoComp), CDec(Valor))

            If ValidaDatos.ExisteInfoEnDATASET(ds_Respuesta, 0) = True Then
                Return Trim(ds_Respuesta.Tables(0).Rows(0).Item("PAGEDIRECC"))
            Else
                Return ""
            End If

        Catch ex As Exception
            Return "Error: " & ex.Message

        End Try
    End Function

    ''' <summary>
    ''' Treats the file as key lines each followed by a value line. A line that exactly matches
    ''' Parametro (case-sensitive, no trimming) returns the line after it, for example "KEY"
    ''' followed by "abc" gives "abc". It returns an empty string when no line matches, Nothing when
    ''' the key is the last line, and "Archivo No Encontrado" for a missing file.
    ''' </summary>
    Public Function ExtraerInformacionConfigINI(ByVal PathFile As String, ByVal Parametro As String) As String
        If System.IO.File.Exists(PathFile) = False Then
            Return "Archivo No Encontrado"
        Else
            Dim strLinea As String
            Dim SR As System.IO.StreamReader
            ' *** DECLARAMOS LA VARIABLE OBJETO DEL TIPO STREAMREADER
            SR = New System.IO.StreamReader(PathFile)
            ' *** LEEMOS LA LINEA ACTUAL DEL FICHERO 
            strLinea = SR.ReadLine()
            ' *** RECORREMOS TODO EL FICHERO
            Do Until strLinea Is Nothing
                If strLinea = Parametro Then
                    strLinea = SR.ReadLine()
                    SR.Close()
                    Return strLinea
                End If
                ' *** LEEMOS LA SIGUIENTE LINEA DEL FICHERO 
                strLinea = SR.ReadLine()
            Loop
            ' *** CERRRAMOS EL OBJETO STREAMREADER 
            SR.Close()
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Normalises commas to periods and truncates both operands to NoDecimales places before
    ''' applying the operator. For example, "1,256" + "2" with 2 decimals becomes 1.25 + 2.00 =
    ''' 3.25, returned as "3.25". An unrecognised operator leaves the result at 0.
    ''' </summary>
    Public Function RealizaSumaServidor10(ByVal Valor1 As String, ByVal Valor2 As String, ByVal OperacionAritmetica As String, ByVal NoDecimales As Integer)
        Valor1 = Valor1.Replace(",", ".")
        Valor2 = Valor2.Replace(",", ".")

        Dim sr As String
        Dim str1 As String = FormateaDatoServidor10(Valor1, NoDecimales)
        Dim str2 As String = FormateaDatoServidor10(Valor2, NoDecimales)
        Dim dResultado As Double
        'Evaluando operación
        If OperacionAritmetica = "+" Then
            dResultado = CDbl(str1) + CDbl(str2)
        ElseIf OperacionAritmetica = "-" Then
            dResultado = CDbl(str1) - CDbl(str2)
        ElseIf OperacionAritmetica = "*" Then
            dResultado = CDbl(str1) * CDbl(str2)
        ElseIf OperacionAritmetica = "/" Then
            dResultado = CDbl(str1) / CDbl(str2)
        End If

        ' The implicit Double-to-string conversion follows the current culture, so any comma
        ' decimal separator is turned back into a period.
        sr = dResultado
        Return sr.Replace(",", ".")
    End Function
    ''' <summary>
    ''' Truncates rather than rounds: "3.14159" with 2 decimals gives "3.14", and "3" with 3 gives
    ''' "3.000". Text that does not split into exactly two parts keeps only its first part with
    ''' decimals "0", and 0 decimals returns the integer part alone.
    ''' </summary>
    Private Function FormateaDatoServidor10(ByVal sValor As String, ByVal iDecimales As Integer) As String
        Dim arrValor() As String = sValor.Split(".")
        Dim sEnteros As String
        Dim sDecimales As String
        Dim lenD As Integer
        If arrValor.Length = 2 Then
            sEnteros = arrValor(0)
            sDecimales = arrValor(1)
        Else
            sEnteros = arrValor(0)
            sDecimales = "0"
        End If
        Dim dato As String
        If iDecimales = 0 Then
            dato = sEnteros
        Else
            lenD = sDecimales.Length
            If lenD > iDecimales Then
                sDecimales = sDecimales.Substring(0, iDecimales)
                lenD = sDecimales.Length
            End If
            For cont As Integer = lenD To iDecimales - 1
                sDecimales = sDecimales & "0"
            Next
            dato = sEnteros & "." & sDecimales
        End If
        Return dato
    End Function


    ''' <summary>
    ''' Spells a dollar amount in English. Str gives the digits; cents come from the first two
    ''' decimal digits, and the integer part is read in three-digit groups from the right, each
    ''' suffixed by Denominacion for its position (1 none, 2 Thousand, up to 5 Trillion). For
    ''' example, 1234.5 yields "One Thousand Two Hundred Thirty Four Dollars", with cents "Fifty ".
    ''' </summary>
    Public Function NumeroEnLetras(ByVal dCosto As Double, ByVal SiDecimal As Boolean) As String

        Dim Denominacion(9) As String
        Denominacion(2) = " Thousand "
        Denominacion(3) = " Million "
        Denominacion(4) = " Billion "
        Denominacion(5) = " Trillion "

        Dim MontoConDecimales, MontoSinDecimales As Object
        Dim MiNumero As String
        Dim Encontrado As Object
        Dim PosNumLetras, MontoParcial As Object

        MiNumero = Trim(Str(dCosto))
        Encontrado = InStr(MiNumero, ".")

        If Encontrado > 0 Then
            ' Appending "00" and keeping two characters turns "5" into "50" and truncates "567" to
            ' "56".
            MontoConDecimales = ObtenerDecenas(Left(Mid(MiNumero, Encontrado + 1) & "00", 2))
            MiNumero = Trim(Left(MiNumero, Encontrado - 1))
        End If

        PosNumLetras = 1

        Do While MiNumero <> ""
            MontoParcial = ObtenerCentenas(Right(MiNumero, 3))
            If MontoParcial <> "" Then
                ' Groups are prepended because the loop walks from the lowest group upward;
                ' all-zero groups return Nothing and are skipped, so one million reads "One
                ' Million" with no "Thousand".
                MontoSinDecimales = MontoParcial & Denominacion(PosNumLetras) & MontoSinDecimales
            End If
            If Len(MiNumero) > 3 Then
                MiNumero = Left(MiNumero, Len(MiNumero) - 3)
            Else
                MiNumero = ""
            End If
            PosNumLetras = PosNumLetras + 1
        Loop

        ' Singular wording applies only when the whole text is exactly "One"; a zero amount, left
        ' unset, matches the empty case.
        Select Case MontoSinDecimales
            Case ""
                MontoSinDecimales = "No Dollars"
            Case "One"
                MontoSinDecimales = "One Dollar"
            Case Else
                MontoSinDecimales = MontoSinDecimales & " Dollars"
        End Select

        Select Case MontoConDecimales
            Case ""
                MontoConDecimales = " and No Cents"
            Case "One"
                MontoConDecimales = " and One Cent"
            Case Else
                MontoConDecimales = " and " & MontoConDecimales & " Cents"
        End Select

        If SiDecimal Then
            Return MontoSinDecimales & MontoConDecimales
        Else
            Return MontoSinDecimales
        End If


    End Function

    ''' <summary>
    ''' Spells one group of up to three digits. It pads to three digits, writes the hundreds, then
    ''' either the last two digits as a pair or, when the middle digit is zero, just the units. For
    ''' example, "105" becomes "One Hundred Five".
    ''' </summary>
    Private Function ObtenerCentenas(ByVal MiNumero As Object) As Object
        Dim Centenas As String
        If Val(MiNumero) = 0 Then
            Return Nothing
        End If
        MiNumero = Right("000" & MiNumero, 3)
        If Mid(MiNumero, 1, 1) <> "0" Then
            Centenas = ObtenerDigito(Mid(MiNumero, 1, 1)) & " Hundred "
        End If
        'se obtienen las unidades del número de la posición dos a la tres...
        If Mid(MiNumero, 2, 1) <> "0" Then
            Centenas = Centenas & ObtenerDecenas(Mid(MiNumero, 2))
        Else
            Centenas = Centenas & ObtenerDigito(Mid(MiNumero, 3))
        End If

        Return Centenas

    End Function

    ''' <summary>
    ''' Expects two digit characters. A leading 1 selects a teen word from the full two-digit value;
    ''' otherwise it produces a tens word with a trailing space plus the unit word, so "05" gives
    ''' "Five" and "00" gives an empty string.
    ''' </summary>
    Private Function ObtenerDecenas(ByVal TextoDecenas As Object) As Object
        Dim Decenas As String = ""
        Dim iDecenas As Double
        If Val(Left(CStr(TextoDecenas), 1)) = 1 Then

            Dim valor As Double = Val(TextoDecenas)
            If valor = 10 Then
                Decenas = "Ten"
            ElseIf valor = 11 Then
                Decenas = "Eleven"
            ElseIf valor = 12 Then
                Decenas = "Twelve"
            ElseIf valor = 13 Then
                Decenas = "Thirteen"
            ElseIf valor = 14 Then
                Decenas = "Fourteen"
            ElseIf valor = 15 Then
                Decenas = "Fifteen"
            ElseIf valor = 16 Then
                Decenas = "Sixteen"
            ElseIf valor = 17 Then
                Decenas = "Seventeen"
            ElseIf valor = 18 Then
                Decenas = "Eighteen"
            ElseIf valor = 19 Then
                Decenas = "Nineteen"
            End If
        Else

            iDecenas = Val(Left(CStr(TextoDecenas), 1))
            If iDecenas = 2 Then
                Decenas = "Twenty "
            ElseIf iDecenas = 3 Then
                Decenas = "Thirty "
            ElseIf iDecenas = 4 Then
                Decenas = "Forty "
            ElseIf iDecenas = 5 Then
                Decenas = "Fifty "
            ElseIf iDecenas = 6 Then
                Decenas = "Sixty "
            ElseIf iDecenas = 7 Then
                Decenas = "Seventy "
            ElseIf iDecenas = 8 Then
                Decenas = "Eighty "
            ElseIf iDecenas = 9 Then
                Decenas = "Ninety "
            End If
            Decenas = Decenas & ObtenerDigito(Right(CStr(TextoDecenas), 1))
        End If

        Return Decenas

    End Function

    ''' <summary>
    ''' Only 1 to 9 have words; zero or anything else returns an empty string, which lets callers
    ''' skip zero digits.
    ''' </summary>
    Private Function ObtenerDigito(ByVal Digito As Object) As Object

        Dim valor As Double = Val(Digito)
        If valor = 1 Then
            Return "One"
        ElseIf valor = 2 Then
            Return "Two"
        ElseIf valor = 3 Then
            Return "Three"
        ElseIf valor = 4 Then
            Return "Four"
        ElseIf valor = 5 Then
            Return "Five"
        ElseIf valor = 6 Then
            Return "Six"
        ElseIf valor = 7 Then
            Return "Seven"
        ElseIf valor = 8 Then
            Return "Eight"
        ElseIf valor = 9 Then
            Return "Nine"
        End If
        Return ""

    End Function


    ''' <summary>
    ''' Returns a status ("1" or "0") and either the code or an error message. The code is the first
    ''' letter of the paternal surname, its first vowel after that letter, the maternal and
    ''' given-name initials, then two-digit year, month and day. For example, "TORRE", "VALLE",
    ''' "MONTE" with 12/7/1985 gives "TOVM850712".
    ''' </summary>
    Public Function ObtieneRFC(ByVal sNombre As String, ByVal sPaterno As String, ByVal sMaterno As String,
                               ByVal sDiaNac As String, ByVal sMesNac As String, ByVal sAnioNac As String) As String()
        Dim objF As New FuncionesGenerales_V2.Formateo
        Dim arrResp(2) As String
        sNombre = objF.EliminaSimbolosSQL(sNombre, False)
        sPaterno = objF.EliminaSimbolosSQL(sPaterno, False)
        sMaterno = objF.EliminaSimbolosSQL(sMaterno, False)

        If sNombre.Length = 0 Or sPaterno.Length = 0 Or sMaterno.Length = 0 Or
            sDiaNac.Length = 0 Or sMesNac.Length = 0 Or sAnioNac.Length = 0 Then
            arrResp(0) = "0"
            arrResp(1) = "Falta Datos"
            Return arrResp
        End If

        If sNombre.Length < 3 Or sPaterno.Length < 3 Or sMaterno.Length < 3 Then
            arrResp(0) = "0"
            arrResp(1) = "Nombre, Apellido Paterno o Apellido Materno Erroneo"
            Return arrResp
        End If

        'Primera letra y primera vocal interna del paterno, inicial del materno y del nombre, y AAMMDD
        sPaterno = objF.Quita_Acentos(sPaterno).ToUpper
        arrResp(0) = "1"
        ' IndexOfAny starts at position 1 on the accent-stripped upper-case surname; when no vowel
        ' follows, it returns -1 and Substring throws to the caller.
        arrResp(1) = sPaterno.Substring(0, 1) & sPaterno.Substring(sPaterno.IndexOfAny("AEIOU".ToCharArray, 1), 1) &
                     objF.Quita_Acentos(sMaterno.Substring(0, 1) & sNombre.Substring(0, 1)).ToUpper &
                     Right(sAnioNac, 2) & Right("0" & sMesNac, 2) & Right("0" & sDiaNac, 2)
        Return arrResp

    End Function


End Class
