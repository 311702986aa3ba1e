''' <summary>
''' Turns compact date and time strings into readable Spanish text, and turns displayed dates back
''' into the compact "yyyyMMdd" form that FormatoFecha reads. Numeric strings get commas between
''' groups of three digits, followed by " %", preceded by "$ ", or with the decimals dropped. Other
''' methods spell, title-case, pad, strip accents from, or remove SQL words and symbols from text.
''' The class has no fields, so calls share no state and can run in any order; the only links are
''' the private helpers behind the FormatoFecha and Rellena_Cadena overloads and the grouping
''' routine repeated in the three number formatters. Most methods catch their own exceptions and
''' return a fixed text such as "Fecha Erronea" or "Dato Invalido", or the exception message, so
''' callers must check the returned string instead of expecting an exception.
''' </summary>
Public Class Formateo
  
  ''' <summary>
  ''' Reads the time from fixed positions: characters 1-2 are the hours, 3-4 the minutes, and 5-6
  ''' the seconds when bl_SiSegundos is True, so "143005" gives "14:30" or "14:30:05". The parts are
  ''' not checked as numbers, and characters past the used positions are ignored.
  ''' </summary>
  Public Function FormatoHora(ByVal str_Hora As String, ByVal bl_SiSegundos As Boolean) As String
    ' Regresa la hora en formato Legible.
    
    Dim str_Minutos As String
    Dim str_Horas As String
    Dim str_Segundos As String
    
    Try
      ' Text too short for hours and minutes gives "-"; a null string throws on Length, and the
      ' Catch sets "Hora Erronea", which the final Return passes back.
      If str_Hora.Length < 4 Then
        Return "-"
      End If
      
      str_Horas = Mid(str_Hora, 1, 2)
      str_Minutos = Mid(str_Hora, 3, 2)
    
      If bl_SiSegundos = False Then
        Return str_Horas & ":" & str_Minutos
      Else
        ' Seconds need six characters, so "1430" with seconds requested gives "-", not "14:30".
        If str_Hora.Length < 6 Then
          Return "-"
        Else
          str_Segundos = Mid(str_Hora, 5, 2)
          Return str_Horas & ":" & str_Minutos & ":" & str_Segundos 
        End If
      End If
      
    Catch ex As Exception
      FormatoHora = "Hora Erronea"
    End Try
    
    Return FormatoHora
  End Function
  
  ''' <summary>
  ''' Uses "/" as the separator; the overload below lets the caller choose it, and both go straight
  ''' to Funcion_FormatoFecha.
  ''' </summary>
  Public Function FormatoFecha(ByVal str_Fecha As String, ByVal int_TipoFormato As Integer) As String
    'Regresa La fecha en formato Legible.
    Return Funcion_FormatoFecha(str_Fecha, int_TipoFormato, "/")
  End Function
  
  Public Function FormatoFecha(ByVal str_Fecha As String, ByVal int_TipoFormato As Integer, ByVal str_CaracterSeparador As String) As String
    Return Funcion_FormatoFecha(str_Fecha, int_TipoFormato, str_CaracterSeparador)
  End Function
  
  '---------------------------------------------------------------------------------------
   
  Private Function Funcion_FormatoFecha(ByVal str_Fecha As String, ByVal int_TipoFormato As Integer, _
                                        str_CaracterSeparador As String) As String
    ' Reads str_Fecha as "yyyyMMdd" at fixed positions, looks up the Spanish month and weekday
    ' names, and builds the layout chosen by int_TipoFormato. For "20240315" with "/", type 1
    ' gives "15/03/2024", 3 gives "Viernes, 15/Marzo/2024", 6 gives "15/Mar/2024", 7 gives "a 15
    ' de Marzo de 2024" and 8 gives "2024/03/15".
    Dim str_DiaSemana As String
    Dim str_Anio As String
    Dim str_Mes As String
    Dim str_Dia As String
    Dim str_NombreMes As String
    Dim str_NombreMesCorto As String
    Dim str_Salida As String
    Dim DiaSemana As Integer
    
    ' Only type 5 uses this object; it is created on every call, before the Try.
    Dim llamada_local As New FuncionesEspecificas

    Try
      
      ' Only the length is checked here; characters after the eighth are ignored, and non-digits
      ' make CInt throw when the date is built below, which ends in "Fecha Erronea".
      If str_Fecha.Length < 8 Then
        Funcion_FormatoFecha = "Fecha Erronea"
        Exit Function
      End If
      
      str_Dia = Mid(str_Fecha, 7, 2)
      str_Mes = Mid(str_Fecha, 5, 2)
      str_Anio = Mid(str_Fecha, 1, 4)
          
      ' A month outside 01-12 leaves both names unset, but New Date below then throws, so no
      ' format ever uses an unset month name.
      Select Case str_Mes
        Case "01"
          str_NombreMes = "Enero"
          str_NombreMesCorto = "Ene"
        Case "02"
          str_NombreMes = "Febrero"
          str_NombreMesCorto = "Feb"
        Case "03"
          str_NombreMes = "Marzo"
          str_NombreMesCorto = "Mar"
        Case "04"
          str_NombreMes = "Abril"
          str_NombreMesCorto = "Abr"
        Case "05"
          str_NombreMes = "Mayo"
          str_NombreMesCorto = "May"
        Case "06"
          str_NombreMes = "Junio"
          str_NombreMesCorto = "Jun"
        Case "07"
          str_NombreMes = "Julio"
          str_NombreMesCorto = "Jul"
        Case "08"
          str_NombreMes = "Agosto"
          str_NombreMesCorto = "Ago"
        Case "09"
          str_NombreMes = "Septiembre"
          str_NombreMesCorto = "Sep"
        Case "10"
          str_NombreMes = "Octubre"
          str_NombreMesCorto = "Oct"
        Case "11"
          str_NombreMes = "Noviembre"
          str_NombreMesCorto = "Nov"
        Case "12"
          str_NombreMes = "Diciembre"
          str_NombreMesCorto = "Dic"
      End Select
        
      ' The date is built from its numbers, so the weekday does not depend on the culture. An
      ' impossible date goes to the Catch. With the default first day, 1 is Sunday.
      DiaSemana = Weekday(New Date(CInt(str_Anio), CInt(str_Mes), CInt(str_Dia)))

      Select Case DiaSemana
        Case 1
          str_DiaSemana = "Domingo"
        Case 2
          str_DiaSemana = "Lunes"
        Case 3
          str_DiaSemana = "Martes"
        Case 4
          str_DiaSemana = "Miercoles"
        Case 5
          str_DiaSemana = "Jueves"
        Case 6
          str_DiaSemana = "Viernes"
        Case 7
          str_DiaSemana = "Sabado"
      End Select
        
      ' An unknown int_TipoFormato gives "Opción incorrecta" only for a valid date; an invalid
      ' date has already ended in "Fecha Erronea".
      Select Case int_TipoFormato
        Case 1
          str_Salida = str_Dia & str_CaracterSeparador & str_Mes & str_CaracterSeparador & str_Anio
        Case 2
          str_Salida = str_Dia & str_CaracterSeparador & str_NombreMes & str_CaracterSeparador & str_Anio
        Case 3
          str_Salida = str_DiaSemana & ", " & str_Dia & str_CaracterSeparador & str_NombreMes & str_CaracterSeparador & str_Anio
        Case 4
          str_Salida = "a los " & str_Dia & " días del " & str_NombreMes & " de " & str_Anio
        Case 5
          ' Val turns "05" into 5 and "2024" into 2024 before they are passed to
          ' ConvierteNumeroASTexto; this form says "de" where type 4 says "del".
          str_Salida = "a los " & llamada_local.ConvierteNumeroASTexto(Val(str_Dia)) & " días de " & str_NombreMes & " de " & llamada_local.ConvierteNumeroASTexto(Val(str_Anio))
        Case 6
          str_Salida = str_Dia & str_CaracterSeparador & str_NombreMesCorto & str_CaracterSeparador & str_Anio
        Case 7
          str_Salida = "a " & str_Dia & " de " & str_NombreMes & " de " & str_Anio
        Case 8
          str_Salida = str_Anio & str_CaracterSeparador & str_Mes & str_CaracterSeparador & str_Dia
        Case Else
          str_Salida = "Opción incorrecta"
      End Select
        
      Funcion_FormatoFecha = str_Salida
      
     Catch ex As Exception
      Funcion_FormatoFecha = "Fecha Erronea"
    End Try

  End Function
  
  '----------------------------------------------------------------------------------------------------

  Public Function FormatoPorcentaje(ByVal str_Porcentaje As String, ByVal bl_Decimal As Boolean, ByVal int_Digitos As Integer) As String
    ' Formats a numeric string as a percentage: the integer part gets a comma before each group of
    ' three digits counted from the right, the decimals follow a dot, then " %". "1234567.891"
    ' with bl_Decimal True and int_Digitos 2 gives "1,234,567.89 %"; extra digits are cut, not
    ' rounded, and with bl_Decimal False they are dropped.
    Dim arr_Porcentaje() As String
    Dim num_Long As Integer
    Dim num_Ini As Integer
    Dim num_Aux As Integer
    Dim num_Aux1 As Double
    Dim num_Ult As Integer
    Dim pos_Coma As Integer
    Dim arr_Cadena() As String
    Dim str_Salida As String
    
    Try
      
      ' A comma counts as the decimal separator only past the first character, so "1234,5" splits
      ' into "1234" and "5" and gives "1,234.50 %"; a comma at the start falls to the dot split.
      pos_Coma = str_Porcentaje.IndexOf(",")
            
      If pos_Coma > 0 Then
        arr_Porcentaje = str_Porcentaje.Split(",")
      Else
        arr_Porcentaje = str_Porcentaje.Split(".")
      End If
            
      str_Porcentaje = arr_Porcentaje(0)
      num_Long = str_Porcentaje.Length
      ' num_Ini counts the full three-digit groups and num_Ult the size of the leading partial
      ' one: for "1234567", num_Ini is 2 and num_Ult 1, so arr_Cadena, with num_Ini + 1 slots,
      ' holds "1", "234" and "567".
      num_Aux1 = num_Long / 3
      num_Ini = Math.Floor(num_Aux1)
      ReDim arr_Cadena(num_Ini)
      num_Ult = num_Long - (num_Ini * 3)

      If num_Ini > 0 Then
        ' This pass cuts the groups, moving num_Ult forward by three to the start of the next
        ' group; the second pass joins them.
        For num_Aux = 0 To num_Ini
          If num_Aux = 0 Then
            arr_Cadena(num_Aux) = str_Porcentaje.Substring(0, num_Ult)
          Else
            arr_Cadena(num_Aux) = str_Porcentaje.Substring(num_Ult, 3)
            num_Ult = num_Ult + 3
          End If
        Next
                 
        For num_Aux = 0 To num_Ini
          If num_Aux = 0 Then
            str_Salida = arr_Cadena(num_Aux)
          Else
            ' When the digit count is a multiple of three the first group is empty, and after a
            ' lone minus sign no comma belongs either: "123456" gives "123,456" and "-123456"
            ' gives "-123,456".
            If str_Salida = "-" Or str_Salida.Trim.Length = 0 Then
              str_Salida = str_Salida & arr_Cadena(num_Aux)
            Else
              str_Salida = str_Salida & "," & arr_Cadena(num_Aux)
            End If
          End If
        Next
      Else
        ' An empty integer part becomes "0", so ".5" gives "0.50 %".
        If str_Porcentaje.Length = 0 Then
          str_Porcentaje = "0"
        End If
        str_Salida = str_Porcentaje
      End If
                  
      ' Removes a comma still at the front, as in ",5", which was split on the dot and gives "5.00
      ' %".
      str_Salida = str_Salida.TrimStart(",")
            
      ' Anything other than exactly two parts, as with no separator or "1.234.567", is treated as
      ' having no decimals, so "1.234.567" gives "1.00 %" with bl_Decimal True.
      If arr_Porcentaje.Length = 2 Then
        If arr_Porcentaje(1).Length > 2 Then
          If bl_Decimal Then
            ' An int_Digitos larger than the decimal count makes Substring throw, which returns
            ' "Dato Invalido".
            str_Salida = str_Salida & "." & arr_Porcentaje(1).Substring(0, int_Digitos) & " %"
          Else
            str_Salida = str_Salida & " %"
          End If
        Else
          ' One or two decimals, or none after the separator, are padded to exactly two with
          ' zeros, whatever int_Digitos is: "7.5" gives "7.50 %" and "7." gives "7.00 %".
          If bl_Decimal Then
            If arr_Porcentaje(1).Length = 0 Then
              str_Salida = str_Salida & "." & arr_Porcentaje(1) & "00" & " %"
            Else
              If arr_Porcentaje(1).Length = 1 Then
                str_Salida = str_Salida & "." & arr_Porcentaje(1) & "0" & " %"
              Else
                str_Salida = str_Salida & "." & arr_Porcentaje(1) & " %"
              End If
            End If
          Else
            str_Salida = str_Salida & " %"
          End If
        End If
      Else
        If bl_Decimal Then
          str_Salida = str_Salida & ".00 %"
        Else
          str_Salida = str_Salida & " %"
        End If
      End If
      
      Return str_Salida
      
    Catch ex As Exception
      Return "Dato Invalido"
    End Try
      
  End Function
  
  '----------------------------------------------------------------------------------------------------

  Public Function FormatoPrecio(ByVal str_Precio As String, ByVal bl_Decimal As Boolean, ByVal int_Digitos As Integer) As String
    ' Follows the grouping and decimal rules of FormatoPorcentaje, with "$ " in front instead of "
    ' %" after: "1234567.891" with two digits gives "$ 1,234,567.89", and "" gives "$ 0.00" when
    ' bl_Decimal is True.
    Dim arr_Precio() As String
    Dim num_Long As Integer
    Dim num_Ini As Integer
    Dim num_Aux As Integer
    Dim num_Aux1 As Double
    Dim num_Ult As Integer
    Dim pos_Coma As Integer
    Dim arr_Cadena() As String
    Dim str_Salida As String

    Try
      
      pos_Coma = str_Precio.IndexOf(",")
            
      If pos_Coma > 0 Then
        arr_Precio = str_Precio.Split(",")
      Else
        arr_Precio = str_Precio.Split(".")
      End If
            
      str_Precio = arr_Precio(0)
      num_Long = str_Precio.Length
      num_Aux1 = num_Long / 3
      num_Ini = Math.Floor(num_Aux1)
      ReDim arr_Cadena(num_Ini)
      num_Ult = num_Long - (num_Ini * 3)

      If num_Ini > 0 Then
        For num_Aux = 0 To num_Ini
          If num_Aux = 0 Then
            arr_Cadena(num_Aux) = str_Precio.Substring(0, num_Ult)
          Else
            arr_Cadena(num_Aux) = str_Precio.Substring(num_Ult, 3)
            num_Ult = num_Ult + 3
          End If
        Next
                 
        For num_Aux = 0 To num_Ini
          If num_Aux = 0 Then
            str_Salida = arr_Cadena(num_Aux)
          Else
            If str_Salida = "-" Or str_Salida.Trim.Length = 0 Then
              str_Salida = str_Salida & arr_Cadena(num_Aux)
            Else
              str_Salida = str_Salida & "," & arr_Cadena(num_Aux)
            End If
          End If
        Next
      Else
        If str_Precio.Length = 0 Then
          str_Precio = "0"
        End If
        str_Salida = str_Precio
      End If
                  
      str_Salida = str_Salida.TrimStart(",")
            
      ' The sign stays after the dollar sign: "-1234.5" gives "$ -1,234.50".
      If arr_Precio.Length = 2 Then
        If arr_Precio(1).Length > 2 Then
          If bl_Decimal Then
            str_Salida = "$ " & str_Salida & "." & arr_Precio(1).Substring(0, int_Digitos)
          Else
            str_Salida = "$ " & str_Salida
          End If
        Else
          If bl_Decimal Then
            If arr_Precio(1).Length = 0 Then
              str_Salida = "$ " & str_Salida & "." & arr_Precio(1) & "00"
            Else
              If arr_Precio(1).Length = 1 Then
                str_Salida = "$ " & str_Salida & "." & arr_Precio(1) & "0"
              Else
                str_Salida = "$ " & str_Salida & "." & arr_Precio(1)
              End If
            End If
          Else
            str_Salida = "$ " & str_Salida
          End If
        End If
      Else
        If bl_Decimal Then
          str_Salida = "$ " & str_Salida & ".00"
        Else
          str_Salida = "$ " & str_Salida
        End If
      End If
      
    Return str_Salida
    
    Catch ex As Exception
      Return "Dato Invalido"
    End Try
    
  End Function
  
   '----------------------------------------------------------------------------------------------------

  Public Function FormatoCantidad(ByVal str_Cantidad As String) As String
    ' Groups the integer part with commas as FormatoPorcentaje does, but every branch below leaves
    ' the decimals out: "1234567.891" gives "1,234,567".
    Dim arr_Cantidad() As String
    Dim num_Long As Integer
    Dim num_Ini As Integer
    Dim num_Aux As Integer
    Dim num_Aux1 As Double
    Dim num_Ult As Integer
    Dim pos_Coma As Integer
    Dim arr_Cadena() As String
    Dim str_Salida As String

    Try
      
      pos_Coma = str_Cantidad.IndexOf(",")
            
      If pos_Coma > 0 Then
        arr_Cantidad = str_Cantidad.Split(",")
      Else
        arr_Cantidad = str_Cantidad.Split(".")
      End If
            
      str_Cantidad = arr_Cantidad(0)
      num_Long = str_Cantidad.Length
      num_Aux1 = num_Long / 3
      num_Ini = Math.Floor(num_Aux1)
      ReDim arr_Cadena(num_Ini)
      num_Ult = num_Long - (num_Ini * 3)
        
      If num_Ini > 0 Then
        For num_Aux = 0 To num_Ini
          If num_Aux = 0 Then
            arr_Cadena(num_Aux) = str_Cantidad.Substring(0, num_Ult)
          Else
            arr_Cadena(num_Aux) = str_Cantidad.Substring(num_Ult, 3)
            num_Ult = num_Ult + 3
          End If
        Next
                
        For num_Aux = 0 To num_Ini
          If num_Aux = 0 Then
            str_Salida = arr_Cadena(num_Aux)
          ElseIf str_Salida = "-" Then
            str_Salida = str_Salida & arr_Cadena(num_Aux)
          Else
            str_Salida = str_Salida & "," & arr_Cadena(num_Aux)
          End If
        Next
      Else
        ' An empty integer part stays empty, so ".5" gives "".
        str_Salida = str_Cantidad
      End If
              
      str_Salida = str_Salida.TrimStart(",")
           
      If arr_Cantidad.Length = 2 Then
        If arr_Cantidad(1).Length > 2 Then
          str_Salida = str_Salida
        Else
          str_Salida = str_Salida
        End If
      Else
        str_Salida = str_Salida
      End If
      
      Return str_Salida
 
    Catch ex As Exception
      Return "Dato Invalido"
    End Try
    
  End Function
  
  '----------------------------------------------------------------------------------------------------

  Public Function Cadena_to_Deletreo(ByVal str_Cadena As String) As String
    ' Spells a code one character at a time, upper-cased and joined by "-": digits become their
    ' Spanish names, other characters are kept, and any "-" in the input is dropped, so "ab-12"
    ' gives "A-B-UNO-DOS".
    Dim x As Double
    Dim Resultado As String = ""
    Dim Letra_Cadena As String
    Dim Sale As String
    Dim num_aux As Double
    
    ' This runs before the Try, so a null str_Cadena throws to the caller instead of returning a
    ' message.
    str_Cadena = str_Cadena.ToUpper

    Try

      For x = 1 To str_Cadena.Length

        Letra_Cadena = Mid(str_Cadena, x, 1)

        If Letra_Cadena <> "-" Then
                   
          ' The joining dash depends on the position, not on what is already written, so a dropped
          ' leading "-" still leaves one: "-a" gives "-A".
          If x > 1 Then
            Resultado = Resultado & "-"
          End If
                                
          If IsNumeric(Letra_Cadena) Then
            num_aux = Val(Letra_Cadena)
            Select Case num_aux
              Case 0
                Sale = "CERO"
              Case 1
                Sale = "UNO"
              Case 2
                Sale = "DOS"
              Case 3
                Sale = "TRES"
              Case 4
                Sale = "CUATRO"
              Case 5
                Sale = "CINCO"
              Case 6
                Sale = "SEIS"
              Case 7
                Sale = "SIETE"
              Case 8
                Sale = "OCHO"
              Case 9
                Sale = "NUEVE"
            End Select
          
            Resultado = Resultado & Sale
          Else
            Resultado = Resultado & Letra_Cadena
          End If
        End If

      Next

      Cadena_to_Deletreo = Resultado

    Catch ex As Exception
      Cadena_to_Deletreo = ex.Message
    End Try

  End Function
  
  '----------------------------------------------------------------------------------------------------

  Public Function Formato_Fecha_BaseDatos(ByVal str_Fecha As String) As String
    ' Converts a displayed day-month-year date into "yyyyMMdd": "05/03/2024" gives "20240305", and
    ' "15/Marzo/2024" or "15-mar-2024" gives "20240315". Any form it cannot read returns "Fecha
    ' Incorrecta"; the day and year are copied as they stand.
    Dim int_TamFecha As Integer = 0
    Dim str_Dia As String
    Dim str_Mes As String
    Dim str_Ano As String
    Dim num_LugarSeparador0 As Integer
    Dim num_LugarSeparador1 As Integer
    
    Try

      int_TamFecha = str_Fecha.Length

      ' At exactly 10 characters, the fixed positions assume "dd?MM?yyyy". The separators are not
      ' checked, but the month must be numeric, so "1/Mar/2024" is rejected.
      If int_TamFecha = 10 And IsNumeric(Mid(str_Fecha, 4, 2)) Then
        str_Dia = Mid(str_Fecha, 1, 2)
        str_Mes = Mid(str_Fecha, 4, 2)
        str_Ano = Mid(str_Fecha, 7, 4)
      
        Formato_Fecha_BaseDatos = str_Ano & str_Mes & str_Dia
        Exit Function
      
      ElseIf int_TamFecha > 10 Then
      
        ' For each separator, "/" is searched first and "-" only when no "/" is found.
        num_LugarSeparador0 = InStr(1, str_Fecha, "/")
        If num_LugarSeparador0 <= 0 Then
          num_LugarSeparador0 = InStr(1, str_Fecha, "-")
        End If
      
        ' The day takes two digits, so the first separator must be the third character.
        If num_LugarSeparador0 <> 3 Then
          Formato_Fecha_BaseDatos = "Fecha Incorrecta"
          Exit Function
        End If
      
        num_LugarSeparador1 = num_LugarSeparador0 + 1
      
        num_LugarSeparador1 = InStr(num_LugarSeparador0 + 1, str_Fecha, "/")
        If num_LugarSeparador1 <= 0 Then
          num_LugarSeparador1 = InStr(num_LugarSeparador0 + 1, str_Fecha, "-")
        End If
      
        If num_LugarSeparador1 <= 0 Then
          Formato_Fecha_BaseDatos = "Fecha Incorrecta"
          Exit Function
        End If
      
        ' The month is whatever lies between the two separators and the year is the four
        ' characters after the second, so text after the year is ignored: "15/Marzo/2024 10:30"
        ' still gives "20240315".
        str_Dia = Mid(str_Fecha, 1, 2)
        str_Mes = Mid(str_Fecha, num_LugarSeparador0 + 1, (num_LugarSeparador1 - (num_LugarSeparador0 + 1)))
        str_Ano = Mid(str_Fecha, num_LugarSeparador1 + 1, 4)
      
        ' Only month names and their three-letter forms match, in any case; a numeric month, as in
        ' "15/03/2024 10:30", falls to Case Else.
        Select Case str_Mes.ToUpper
          Case "ENERO", "ENE"
            str_Mes = "01"
          Case "FEBRERO", "FEB"
            str_Mes = "02"
          Case "MARZO", "MAR"
            str_Mes = "03"
          Case "ABRIL", "ABR"
            str_Mes = "04"
          Case "MAYO", "MAY"
            str_Mes = "05"
          Case "JUNIO", "JUN"
            str_Mes = "06"
          Case "JULIO", "JUL"
            str_Mes = "07"
          Case "AGOSTO", "AGO"
            str_Mes = "08"
          Case "SEPTIEMBRE", "SEP"
            str_Mes = "09"
          Case "OCTUBRE", "OCT"
            str_Mes = "10"
          Case "NOVIEMBRE", "NOV"
            str_Mes = "11"
          Case "DICIEMBRE", "DIC"
            str_Mes = "12"
          Case Else
            Formato_Fecha_BaseDatos = "Fecha Incorrecta"
            Exit Function
        End Select

        Formato_Fecha_BaseDatos = str_Ano & str_Mes & str_Dia
        Exit Function
      
      ElseIf str_Fecha = "" Then
        Formato_Fecha_BaseDatos = "Fecha Incorrecta"
        Exit Function

      Else
        Formato_Fecha_BaseDatos = "Fecha Incorrecta"
        Exit Function
      
      End If
    
    Catch ex As Exception
      Formato_Fecha_BaseDatos = "Fecha Incorrecta"
    End Try
    
  End Function
  
  '----------------------------------------------------------------------------------------------------

  Public Function Cadena_a_FormatoTitulo(ByVal str_Cadena As String) As String
    ' Lower-cases the whole text, then upper-cases its first character and each character that
    ' follows a space: "JUAN pérez" gives "Juan Pérez". Only a space starts a word, so a letter
    ' after a hyphen or a line break stays lower case.
    Dim pos_Curs As Integer
    Dim Resultado As String
    Dim Temporal As String
    
    Try
      Resultado = str_Cadena.ToUpper
      Resultado = Resultado.ToLower
      Temporal = Mid(Resultado, 1, 1)
      
      ' An empty input is returned unchanged; a null one has already failed on ToUpper, and the
      ' Catch returns the exception message.
      If str_Cadena.Length = 0 Then Return str_Cadena
      Resultado = Temporal.ToUpper & Mid(Resultado, 2, Len(Resultado) - 1)
      pos_Curs = 1
      
      ' pos_Curs restarts the search one past the last space found, so consecutive spaces are each
      ' handled, and the loop ends when InStr returns 0; a trailing space finds an empty next
      ' character and changes nothing.
      Do Until pos_Curs <= 0
        pos_Curs = InStr(pos_Curs, Resultado, " ")
        If pos_Curs > 0 Then
          Temporal = Mid(Resultado, pos_Curs + 1, 1)
          ' The length given to the last Mid can run past the end; Mid then returns only what
          ' remains, so the tail is kept whole.
          Resultado = Mid(Resultado, 1, pos_Curs) & Temporal.ToUpper & Mid(Resultado, pos_Curs + 2, Len(Resultado) - pos_Curs + 2)
        Else
          Return Resultado
        End If
        pos_Curs = pos_Curs + 1
      Loop
      Return Resultado
    
    Catch ex As Exception
      Return ex.Message
    End Try
    
  End Function 
  
  '------------------------------------------------------------------------------------------

  Public Function Rellena_Cadena(ByVal str_Cadena As String, ByVal int_Longitud_Requerida As Integer, ByVal bl_IsHTML As Boolean, ByVal str_Caracter As String) As String
    ' Pads on the right; the overload below picks the side through RellenadoIzq.
    Return Rellenado_de_Cadena(str_Cadena, int_Longitud_Requerida, bl_IsHTML, str_Caracter, False)
  End Function
  
  Public Function Rellena_Cadena(ByVal str_Cadena As String, ByVal int_Longitud_Requerida As Integer, ByVal bl_IsHTML As Boolean, ByVal str_Caracter As String, ByVal RellenadoIzq As Boolean) As String
    Return Rellenado_de_Cadena(str_Cadena, int_Longitud_Requerida, bl_IsHTML, str_Caracter, RellenadoIzq)
  End Function
  
  ''' <summary>
  ''' Adds one copy of str_Caracter per missing position, on the left when RellenadoIzq is True:
  ''' "42" to length 5 with "0" on the left gives "00042". A longer str_Caracter is repeated the
  ''' same number of times, so the result can exceed int_Longitud_Requerida.
  ''' </summary>
  Private Function Rellenado_de_Cadena(ByVal str_Cadena As String, ByVal int_Longitud_Requerida As Integer, ByVal bl_IsHTML As Boolean, ByVal str_Caracter As String, ByVal RellenadoIzq As Boolean)
    Dim Cadena As String
    Dim x As Integer

    Try
      ' Text already at or over the length comes back as it is, never cut.
      If str_Cadena.Length < int_Longitud_Requerida Then
        Cadena = ""
        For x = 1 To int_Longitud_Requerida - str_Cadena.Length
          If str_Caracter = " " Then
            If bl_IsHTML Then
              ' In HTML, each "&nbsp;" counts as one position, though it adds six characters.
              Cadena = Cadena & "&nbsp;"
            Else
              Cadena = Cadena & " "
            End If
          Else
            Cadena = Cadena & str_Caracter
          End If
        Next
        If RellenadoIzq = False Then
          Return str_Cadena & Cadena
        Else
          Return Cadena & str_Cadena
        End If
      Else
        Return str_Cadena
      End If

    Catch ex As Exception
      Return ex.Message
    End Try

  End Function
  
     '---------------------------------------------------------------------------------------

  Public Function Formatea_FichaHistorica(ByVal str_Cadena As String, ByVal bl_IsHTML As Boolean) As String
    ' Rewrites text for display through a three-character window: "@@|" becomes "@ " and is passed
    ' over whole, any other "@" becomes a space, CR and LF each become "<br>" when bl_IsHTML is
    ' True and are dropped otherwise, and every other character is copied. "A@@|B" & vbCrLf & "C"
    ' with HTML gives "A@ B<br><br>C".
    Dim Indice_Cadena As Integer
    Dim Letra As Char
    Dim Letra_Sig As Char
    Dim Letra_Terc As Char
    Dim Cadena_Salida As String
    Dim acciones As Integer
    Dim Letra_Temp As Char

    Try
      Indice_Cadena = 0
      Cadena_Salida = ""

      ' The loop runs once per character, but Indice_Cadena moves by one or three; the loop ends
      ' when fewer than three characters remain, the third Substring throws and the inner Catch
      ' exits.
      For Each Letra_Temp In str_Cadena
        Try
          Letra = str_Cadena.Substring((Indice_Cadena), 1)
          Letra_Sig = str_Cadena.Substring((Indice_Cadena + 1), 1)
          Letra_Terc = str_Cadena.Substring((Indice_Cadena + 2), 1)
        Catch ex As ArgumentOutOfRangeException
          If acciones = 1 Or acciones = 2 Then
            Exit For
          Else
            acciones = 0
            Exit For
          End If
        End Try

        If Letra = "@" Then
          ' When "@@" is not followed by "|", only the first "@" is used and becomes a space, and
          ' the second starts the next window: "@@x" gives "  x".
          If Letra_Sig = "@" Then
            If Letra_Terc = "|" Then
              Cadena_Salida = Cadena_Salida & "@"
              ' Two here plus the one at the end of the step move past all three characters of
              ' "@@|".
              Indice_Cadena = Indice_Cadena + 2
              acciones = 1
            End If
            Cadena_Salida = Cadena_Salida & " "
          Else
            Cadena_Salida = Cadena_Salida & " "
          End If
        ElseIf Asc(Letra) = 10 Or Asc(Letra) = 13 Then
          If bl_IsHTML = True Then
            Cadena_Salida = Cadena_Salida & "<br>"
          End If
        Else
          Cadena_Salida = Cadena_Salida & Letra
        End If

        Indice_Cadena = Indice_Cadena + 1

      Next 'Letra_Temp
      ' The characters left after the last full step, none to two, follow the same rules.
      For Each Letra In str_Cadena.Substring(Indice_Cadena)
        If Letra = "@" Then
          Cadena_Salida = Cadena_Salida & " "
        ElseIf Asc(Letra) = 10 Or Asc(Letra) = 13 Then
          If bl_IsHTML = True Then
            Cadena_Salida = Cadena_Salida & "<br>"
          End If
        Else
          Cadena_Salida = Cadena_Salida & Letra
        End If
      Next

      Formatea_FichaHistorica = Cadena_Salida
      Exit Function

    Catch ex As Exception
      Return ex.Message
    End Try
  End Function
  
  '-------------------------------------------------------------------------------------------------------

  Public Function Quita_Acentos(ByVal Texto As String) As String
    ' Replaces every occurrence of each of the 40 source characters with the character at the same
    ' position of the output string: eight source characters map to each of a, e, i, o and u, four
    ' to the lower-case vowel and then four to the upper-case one. Chr converts codes above 127
    ' through the current ANSI code page, so the source characters follow that setting; characters
    ' not in the table pass through unchanged.
    Dim Cadena_Origen As String
    Dim Cadena_Salida As String
    Dim x As Integer
    Dim Letra1 As String
    Dim Letra2 As String

    Try
      Cadena_Origen = Chr(&HE0) & Chr(&HE1) & Chr(&HE2) & Chr(&HE4) & Chr(&HC0) & Chr(&HC1) & Chr(&HC2) & Chr(&HC4)
      Cadena_Origen = Cadena_Origen & Chr(&HE8) & Chr(&HE9) & Chr(&HEA) & Chr(&HEB) & Chr(&HC8) & Chr(&HC9) & Chr(&HCA) & Chr(&HCB)
      Cadena_Origen = Cadena_Origen & Chr(&HEC) & Chr(&HED) & Chr(&HEE) & Chr(&HEF) & Chr(&HCC) & Chr(&HCD) & Chr(&HCE) & Chr(&HCF)
      Cadena_Origen = Cadena_Origen & Chr(&HF2) & Chr(&HF3) & Chr(&HF4) & Chr(&HF6) & Chr(&HD2) & Chr(&HD3) & Chr(&HD4) & Chr(&HD6)
      Cadena_Origen = Cadena_Origen & Chr(&HF9) & Chr(&HFA) & Chr(&HFB) & Chr(&HFC) & Chr(&HD9) & Chr(&HDA) & Chr(&HDB) & Chr(&HDC)
    
      Cadena_Salida = "aaaaAAAA" & "e" & "e" & "e" & "e" & "E" & "E" & "E" & "E"
      Cadena_Salida = Cadena_Salida & "i" & "i" & "i" & "i" & "I" & "I" & "I" & "I"
      Cadena_Salida = Cadena_Salida & "o" & "o" & "o" & "o" & "O" & "O" & "O" & "O"
      Cadena_Salida = Cadena_Salida & "u" & "u" & "u" & "u" & "U" & "U" & "U" & "U"
    
      For x = 0 To Cadena_Salida.Length - 1
        Letra1 = Cadena_Origen.Substring(x, 1)
        Letra2 = Cadena_Salida.Substring(x, 1)
        Texto = Texto.Replace(Letra1, Letra2)
      Next
      Quita_Acentos = Texto
      Exit Function
    
    Catch ex As Exception
      Quita_Acentos = ex.Message
    End Try
  
  End Function
  
   '----------------------------------------------------------------------------------------------------

  Public Function Redondea_Cantidad(ByVal str_Numero As String, ByVal int_Decimales As Integer) As String
    ' Rounds a decimal string half up to int_Decimales places by looking at the first dropped
    ' digit: "12.345" gives "12.35", "2.005" gives "2.01", "2.004" gives "2.00" and "7" gives
    ' "7.00".
    Dim x As Integer
    Dim z As Integer
    Dim Parte_Entera As String
    Dim Parte_Decimal As String
    
    ' This line is outside the Try, so non-numeric input throws to the caller. Fix cuts toward
    ' zero, so "-12.345" keeps "-12" and the sign of "-0.5" stays in "-0".
    Parte_Entera = Fix(str_Numero)
    If Val(str_Numero) < 0 And Parte_Entera = "0" Then Parte_Entera = "-0"
    
    Try

      If Len(str_Numero) - Len(Parte_Entera) <> 0 Then
        ' Everything after the integer part and one separator character is the decimal text, "345"
        ' for "12.345"; "12." leaves "" and becomes "12.00".
        Parte_Decimal = Right(str_Numero, Len(str_Numero) - Len(Parte_Entera) - 1)
      Else
        Parte_Decimal = ""
        For x = 1 To int_Decimales
          Parte_Decimal = Parte_Decimal & "0"
        Next
      End If
      ' With no digit beyond int_Decimales there is nothing to round, and the decimals are only
      ' cut or padded below.
      If Len(Parte_Decimal) >= int_Decimales + 1 Then
        
        Parte_Decimal = Left(Parte_Decimal, int_Decimales + 1)
        ' The comparison is on text, which orders "0" to "9" as numbers are ordered.
        If Mid(Parte_Decimal, int_Decimales + 1, 1) >= "5" Then
            
          Parte_Decimal = Left(Parte_Decimal, int_Decimales)
          z = Parte_Decimal.Length
          
          Dim num_Decimal As Double
          num_Decimal = Val(Parte_Decimal)
          num_Decimal = num_Decimal + 1
          
          ' The decimals carry into the integer part when the increment gains a digit. "1.996"
          ' with 2 decimals gives 99 + 1 = 100, so the result is "2.00", and "-1.996" gives "-2.00".
          If Len(CStr(num_Decimal)) = int_Decimales + 1 Then
            Parte_Entera = Parte_Entera + Math.Sign(Val(str_Numero))
          End If
                     
          ' Val dropped the leading zeros, so for "2.005" the decimals "00" plus 1 give 1, and
          ' Right gives "1"; the While restores the width z to make "01". On a carry, Right drops
          ' the leading 1, so 100 gives "00".
          Parte_Decimal = Right(num_Decimal, int_Decimales)
          
          x = Parte_Decimal.Length
               
          While x < z
            Parte_Decimal = "0" & Parte_Decimal
            x = x + 1
          End While
        Else
          Parte_Decimal = Left(Parte_Decimal, int_Decimales)
        End If
      Else
        Parte_Decimal = Left(Parte_Decimal, int_Decimales)
    
      End If
   
      x = Parte_Decimal.Length
      ' Short decimal parts are padded on the right: "1.5" with three decimals gives "1.500".
      While x < int_Decimales
        Parte_Decimal = Parte_Decimal & "0"
        x = x + 1
      End While
      Return Parte_Entera & "." & Parte_Decimal

    Catch ex As Exception
      Return ex.Message
    End Try

  End Function
  
  '----------------------------------------------------------------------------------------------------

  Public Function EliminaSimbolosSQL(ByVal Texto As String, ByVal Correo As Boolean) As String
    ' Lower-cases the text and removes SQL keywords, angle brackets and punctuation, writing each
    ' square bracket as "[[]" or "[]]"; under On Error Resume Next a failing statement is passed
    ' over instead of raising.
    On Error Resume Next
    Dim StrResult As String
    Dim StrAnterior As String
    ' Empty or all-space text is returned as given, spaces included.
    If Texto.Trim.Length = 0 Then
      Return Texto
    End If
    ' Lower-casing first lets the lowercase list catch any casing, so "SeLeCt" is removed too, and
    ' the result is lower case.
    StrResult = LCase(Texto)
    ' Writing "[[]" here would let the "]" replacement on the next line rewrite its bracket, so a
    ' null character marks each "[" until the loop turns the mark into "[[]", before null
    ' characters are removed: "a[b]" gives "a[[]b[]]".
    StrResult = Replace(StrResult, "[", "[[" & vbNullChar)
    StrResult = Replace(StrResult, "]", "[]]")
    ' Repeats until nothing more is removed, so that the pieces left around a removed word or
    ' symbol cannot join into a listed word again: "selselectect" and "sel;ect" give "".
    Do
      StrAnterior = StrResult
      StrResult = Replace(StrResult, "<", "")
      StrResult = Replace(StrResult, ">", "")
      StrResult = Replace(StrResult, "script", "")
      StrResult = Replace(StrResult, "select", "")
      StrResult = Replace(StrResult, "table", "")
      StrResult = Replace(StrResult, "create", "")
      StrResult = Replace(StrResult, "insert", "")
      StrResult = Replace(StrResult, "update", "")
      StrResult = Replace(StrResult, "delete", "")
      StrResult = Replace(StrResult, "drop", "")
      StrResult = Replace(StrResult, "exec", "")
      StrResult = Replace(StrResult, "declare", "")
      StrResult = Replace(StrResult, "alter", "")
      StrResult = Replace(StrResult, "union", "")
      StrResult = Replace(StrResult, "null", "")
      StrResult = Replace(StrResult, "schema", "")
      StrResult = Replace(StrResult, "execute", "")
      StrResult = Replace(StrResult, "SCRIPT", "")
      StrResult = Replace(StrResult, "SELECT", "")
      StrResult = Replace(StrResult, "TABLE", "")
      StrResult = Replace(StrResult, "CREATE", "")
      StrResult = Replace(StrResult, "INSERT", "")
      StrResult = Replace(StrResult, "UPDATE", "")
      StrResult = Replace(StrResult, "DELETE", "")
      StrResult = Replace(StrResult, "DROP", "")
      StrResult = Replace(StrResult, "EXEC", "")
      StrResult = Replace(StrResult, "DECLARE", "")
      StrResult = Replace(StrResult, "ALTER", "")
      StrResult = Replace(StrResult, "UNION", "")
      StrResult = Replace(StrResult, "NULL", "")
      StrResult = Replace(StrResult, "SCHEMA", "")
      StrResult = Replace(StrResult, "EXECUTE", "")
      StrResult = Replace(StrResult, ";", "")
      StrResult = Replace(StrResult, """", "")
      StrResult = Replace(StrResult, "[[" & vbNullChar, "[[]")
      StrResult = Replace(StrResult, "'", "")
      StrResult = Replace(StrResult, "%", "")
      StrResult = Replace(StrResult, vbCr, "")
      StrResult = Replace(StrResult, vbLf, "")
      StrResult = Replace(StrResult, vbNullChar, "")
      StrResult = Replace(StrResult, "=", "")
      StrResult = Replace(StrResult, "&", "")
      StrResult = Replace(StrResult, "$", "")
      ' Solo algunas probabilidades de ataques.
      StrResult = Replace(StrResult, "(", "")
      StrResult = Replace(StrResult, ")", "")
      StrResult = Replace(StrResult, "\", "")
      StrResult = Replace(StrResult, ",", "")
      StrResult = Replace(StrResult, "+", "")
      ' With Correo True, "@" and "-" are kept, while the dot is never removed.
      If Not Correo Then
        StrResult = Replace(StrResult, "@", "")
        StrResult = Replace(StrResult, "-", "")
      End If
    Loop Until StrResult = StrAnterior
    Return StrResult
  End Function
  
End Class
