''' <summary>
''' Turns text into a scrambled string that can travel in a URL, and back again. EncriptarURL with
''' action 1 writes each character as a three-digit code and adds a running digital-root offset to
''' every triplet, seeded by a random key from 101 to 199. It then appends the key, turns the
''' triplets back into characters and swaps URL-reserved characters for S1xS tokens; any other
''' action undoes these steps in reverse. Encriptacion repeats the scheme without the tokens, can
''' return the digit string itself, and adds a shift-by-four cipher. Decoding depends on the key
''' triplet sitting last.
''' </summary>
Public Class EncriptacionURLWEB

    Public Function EncriptarURL(ByVal txt_Informacion As String, ByVal int_Accion As Integer) As String

        Dim var_NumAleatorio As Integer
        Dim sReg As String

        If txt_Informacion.Length = 0 Then Return ""

        ' Any action other than 1 takes the decoding path, so passing 0 or 2 decodes.
        If int_Accion = 1 Then
            var_NumAleatorio = NumeroAleatorio()
            Return Encripta(ArmaCadenaParaEncriptado(txt_Informacion), var_NumAleatorio)
        Else
            sReg = DesEncripta(txt_Informacion)
            Return ArmaCadenaParaDesEncriptado(sReg)
        End If

    End Function

    ''' <summary>
    ''' For example, "Ab" becomes "065098", three digits per character; the decoders depend on
    ''' exactly this width.
    ''' </summary>
    Private Function ArmaCadenaParaEncriptado(ByVal txt_Informacion As String) As String
        Dim ContadorParaArmarCadena As Integer

        Dim sValorIngresado As String
        Dim sValorConvertido As String

        sValorConvertido = ""

        For ContadorParaArmarCadena = 1 To Len(txt_Informacion)
            sValorIngresado = Format(Asc(Mid(txt_Informacion, ContadorParaArmarCadena, 1)), "000")
            sValorConvertido = sValorConvertido & sValorIngresado
        Next

        Return sValorConvertido

    End Function

    Private Function ArmaCadenaParaDesEncriptado(ByVal txt_Informacion As String) As String

        Dim ContadorParaArmarCadena As Integer

        Dim sValorIngresado As String
        Dim sValorConvertido As String

        sValorConvertido = ""

        ' Reads three digits at a time and turns each group back into a character, so "065098"
        ' gives "Ab".
        For ContadorParaArmarCadena = 1 To Len(txt_Informacion) Step 3
            sValorIngresado = Chr(Val(Mid(txt_Informacion, ContadorParaArmarCadena, 3)))
            sValorConvertido = sValorConvertido & sValorIngresado
        Next

        Return sValorConvertido

    End Function

    ''' <summary>
    ''' Int(99 * Rnd() + 1) is 1 to 99, and 100 is added, so the key is 101 to 199 and always
    ''' formats to three digits. Randomize reseeds from the system timer on each call.
    ''' </summary>
    Private Function NumeroAleatorio() As Long

        Dim vAleatorio As Long
        Dim Desplaza As Long

        Randomize()
        vAleatorio = Int((99 * Rnd()) + 1)
        Desplaza = vAleatorio + 100

        NumeroAleatorio = Desplaza

    End Function

    ''' <summary>
    ''' Walks back from the last character two at a time, reading each as a digit (a non-digit
    ''' counts as 0), so "12345" gives "135".
    ''' </summary>
    Private Function ExtraeValoresSerie(ByVal NumeroSerie As String) As String

        Dim ValorInvertido As String
        Dim ValorDigito As Long
        Dim Indice As Integer

        ValorInvertido = ""

        For Indice = Len(NumeroSerie) To 1 Step -2
            ValorDigito = ExtraeDigito(Val(Mid(NumeroSerie, Indice, 1)))
            ValorInvertido = Trim(Str(ValorDigito)) & ValorInvertido
        Next

        Return ValorInvertido

    End Function

    ''' <summary>
    ''' Works on the triplets from right to left: each gets the current offset added, and the next
    ''' offset is the digital root of that sum. For example, "065" with key 123 uses offset 6,
    ''' giving triplet 071 and the digit string "071123".
    ''' </summary>
    Private Function Encripta(ByVal Informacion As String, ByVal Aleatorio As Long) As String
        Dim Encriptado As String
        Dim Indice As Integer
        Dim DigitoLL As Long
        Dim ValorLL As Long
        Dim ResultLL As Long

        DigitoLL = ExtraeDigito(Aleatorio)

        ValorLL = DigitoLL
        Encriptado = ""
        For Indice = Len(Informacion) To 1 Step -3
            ResultLL = Val(Mid(Informacion, Indice - 2, 3)) + ValorLL
            Encriptado = Format(ResultLL, "000") + Encriptado
            ValorLL = ExtraeDigito(ResultLL)
        Next

        ' The key triplet goes last so that the decoder can read it from the end.
        Encriptado = Encriptado + Format(Aleatorio, "000")

        ' The digits become characters again, so "071123" becomes "G{", one character longer than
        ' the input.
        Encriptado = ArmaCadenaParaDesEncriptado(Encriptado)

        'INICIO DE PROCESO DE REEMPLAZO DE CARACTERES RESERVADOS
        'PARA EL CAMBIO DE LOS CARACTERES RESERVADOS EN LA INFORMACION DIRECTAMENTE 
        'EN LA URL AL SER ENVIADA
        Encriptado = Encriptado.Replace("&", "S10S")
        ' DesEncripta swaps these same tokens back before rebuilding the digits, so both lists
        ' must stay identical.
        Encriptado = Encriptado.Replace("#", "S11S")
        Encriptado = Encriptado.Replace("<", "S12S")
        Encriptado = Encriptado.Replace(">", "S13S")
        Encriptado = Encriptado.Replace("/", "S14S")
        Encriptado = Encriptado.Replace("+", "S15S")
        Encriptado = Encriptado.Replace("%", "S16S")
        Encriptado = Encriptado.Replace("""", "S17S")
        'TERMINO DE PROCESO DE REEMPLAZO DE CARACTERES RESERVADOS

        Return Encriptado

    End Function

    ''' <summary>
    ''' Reverses Encripta. It takes the key from the last triplet, then subtracts offsets right to
    ''' left, computing each next offset from the still-encoded triplet just as Encripta did after
    ''' adding. For "G{": digits "071123", key 123 gives 6, and 71 - 6 = 65 gives "065".
    ''' </summary>
    Private Function DesEncripta(ByVal Informacion As String) As String
        Dim Aleatorio As Long
        Dim Indice As Integer
        Dim TamCadena As Integer
        Dim ValorLL As Long, ValorLLTMP As Long
        Dim DigitoLL As Long
        Dim Desencriptado As String

        ' Empty input returns "123" instead of a digit string.
        If Len(Informacion) < 1 Then
            DesEncripta = "123"
            Exit Function
        End If

        'INICIO DE PROCESO DE REEMPLAZO DE CARACTERES RESERVADOS
        'PARA EL CAMBIO DE LOS CARACTERES RESERVADOS EN LA INFORMACION DIRECTAMENTE 
        'EN LA URL AL SER ENVIADA
        Informacion = Informacion.Replace("S10S", "&")
        Informacion = Informacion.Replace("S11S", "#")
        Informacion = Informacion.Replace("S12S", "<")
        Informacion = Informacion.Replace("S13S", ">")
        Informacion = Informacion.Replace("S14S", "/")
        Informacion = Informacion.Replace("S15S", "+")
        Informacion = Informacion.Replace("S16S", "%")
        Informacion = Informacion.Replace("S17S", """")
        'TERMINO DE PROCESO DE REEMPLAZO DE CARACTERES RESERVADOS

        Informacion = ArmaCadenaParaEncriptado(Informacion)

        TamCadena = Len(Informacion)
        ' The key is read from the last three digits.
        Aleatorio = Val(Mid(Informacion, TamCadena - 2, 3))

        DigitoLL = ExtraeDigito(Aleatorio)
        ValorLL = DigitoLL
        Desencriptado = ""

        For Indice = Len(Informacion) - 3 To 1 Step -3

            ' The loop visits positions Len-3, Len-6 and so on. A position below 3 occurs only
            ' when the digit count is not a multiple of 3, and the loop stops there.
            If Indice < 3 Then
                DesEncripta = "123"
                Exit For
            End If

            ValorLLTMP = Val(Mid(Informacion, Indice - 2, 3)) - ValorLL
            Desencriptado = Format(ValorLLTMP, "000") + Desencriptado
            ValorLL = ExtraeDigito(Val(Mid(Informacion, Indice - 2, 3)))

        Next

        Return Desencriptado

    End Function

    ''' <summary>
    ''' Computes the digital root by summing decimal digits until one digit is left: 199 gives 19,
    ''' then 10, then 1. A single digit, including 0, returns itself.
    ''' </summary>
    Private Function ExtraeDigito(ByVal Cantidad As Long) As Integer
        Dim Resultado As Long
        Dim Agregado As String
        Dim Indice As Integer

        Agregado = Trim(Str(Cantidad))
        Do
            Indice = 1
            Resultado = 0
            While Indice <= Len(Agregado)
                Resultado += Val(Mid(Agregado, Indice, 1))
                Indice = Indice + 1
            End While
            Agregado = Trim(Str(Resultado))

            If Len(Agregado) = 1 Then
                ExtraeDigito = Resultado
                Exit Function
            End If
        Loop

    End Function

    ''' <summary>
    ''' Returns the line that follows the "[ENCRIPTAR]" header in a fixed INI file, or the reader's
    ''' not-found message.
    ''' </summary>
    Private Function VerificarKey() As String

        Dim LEERINI As String
        LEERINI = ExtraerInformacionConfigINI("C:\Inetpub\wwwroot\Encriptar.ini", "[ENCRIPTAR]")

        Return LEERINI

    End Function

    ''' <summary>
    ''' Returns "Archivo Llave No Encontrado" if the file is missing. Otherwise it looks for a line
    ''' exactly equal to Parametro and returns the next line, or "" if nothing matches. A match on
    ''' the last line returns Nothing, since ReadLine gives Nothing at end of file.
    ''' </summary>
    Private Function ExtraerInformacionConfigINI(ByVal PathFile As String, ByVal Parametro As String) As String
        Dim objStreamReader As System.IO.StreamReader
        Dim val As String

        If System.IO.File.Exists(PathFile) = False Then
            Return "Archivo Llave No Encontrado"
        End If

        ' Abre el archivo
        objStreamReader = New IO.StreamReader(PathFile)

        'lee linea por linea cada valor de configuracion y  valor pasado para buscar
        val = objStreamReader.ReadLine

        While IsNothing(val) = False
            If val = Parametro Then
                val = objStreamReader.ReadLine
                ExtraerInformacionConfigINI = val
                objStreamReader.Close()
                Exit Function
            End If
            val = objStreamReader.ReadLine
        End While

        objStreamReader.Close()

        Return ""

    End Function

End Class


Public Class Encriptacion
    ''' <summary>
    ''' Shifts each character code down by 4 for action 1 and up by 4 otherwise, so "E" becomes "A"
    ''' and back. Any exception raised along the way has its message returned as the result string.
    ''' </summary>
    Public Function Encripta_Basico(ByVal txt_Informacion As String, ByVal int_Accion As Integer) As String

        Dim int_Columna As Integer
        Dim str_Msg As String

        Try

            str_Msg = ""
            For int_Columna = 1 To Len(txt_Informacion)

                If int_Accion = 1 Then
                    str_Msg = str_Msg & Chr(Asc(Mid(txt_Informacion, int_Columna, 1)) - 4)
                Else
                    str_Msg = str_Msg & Chr(Asc(Mid(txt_Informacion, int_Columna, 1)) + 4)
                End If

            Next

            Return str_Msg

        Catch ex As Exception

            Return ex.Message

        End Try

    End Function

    ''' <summary>
    ''' Uses the same scheme as EncriptarURL but without reserved-character tokens.
    ''' ResultadoNumerico must match between encoding and decoding, since it decides whether the
    ''' encoded form stays as digits or becomes characters.
    ''' </summary>
    Public Function Encripta_Medio(ByVal txt_Informacion As String, ByVal int_Accion As Integer, ByVal ResultadoNumerico As Boolean) As String

        Dim var_NumAleatorio As Integer
        Dim sReg As String

        If txt_Informacion.Length = 0 Then Return ""

        If int_Accion = 1 Then
            var_NumAleatorio = NumeroAleatorio()
            Return Encripta(ArmaCadenaParaEncriptado(txt_Informacion), var_NumAleatorio, ResultadoNumerico)
        Else
            sReg = DesEncripta(txt_Informacion, ResultadoNumerico)
            Return ArmaCadenaParaDesEncriptado(sReg)
        End If

    End Function

    Private Function ArmaCadenaParaEncriptado(ByVal txt_Información As String) As String

        Dim num_columna As Integer
        Dim str_Msg As String
        Dim str_inf As String

        str_Msg = ""
        For num_columna = 1 To Len(txt_Información)

            str_inf = Format(Asc(Mid(txt_Información, num_columna, 1)), "000")
            str_Msg = str_Msg & str_inf

        Next
        Return str_Msg

    End Function

    Private Function ArmaCadenaParaDesEncriptado(ByVal txt_Información As String) As String

        Dim num_columna As Integer
        Dim str_Msg As String
        Dim str_inf As String

        str_Msg = ""

        For num_columna = 1 To Len(txt_Información) Step 3

            str_inf = Chr(Val(Mid(txt_Información, num_columna, 3)))
            str_Msg = str_Msg & str_inf

        Next

        Return str_Msg

    End Function

    Private Function NumeroAleatorio() As Long
        Dim vAleatorio As Long
        Dim Desplaza As Long
        Randomize()
        vAleatorio = Int((99 * Rnd()) + 1)
        Desplaza = vAleatorio + 100
        NumeroAleatorio = Desplaza
    End Function

    ''' <summary>
    ''' Takes every second character from the end as a digit, so "12345" gives "135".
    ''' </summary>
    Public Function ExtraeValoresSerie(ByVal NumeroSerie As String) As String
        Dim ValorInvertido As String
        Dim ValorDigito As Long
        Dim Indice As Integer

        ValorInvertido = ""
        For Indice = Len(NumeroSerie) To 1 Step -2
            ValorDigito = ExtraeDigito(Val(Mid(NumeroSerie, Indice, 1)))
            ValorInvertido = Trim(Str(ValorDigito)) + ValorInvertido
        Next
        Return ValorInvertido
    End Function

    Private Function Encripta(ByVal Información As String, ByVal Aleatorio As Long, ByVal ResultadoNumerico As Boolean) As String
        Dim Encriptado As String
        Dim Indice As Integer
        Dim DigitoLL As Long
        Dim ValorLL As Long
        Dim ResultLL As Long

        DigitoLL = ExtraeDigito(Aleatorio)

        ValorLL = DigitoLL
        Encriptado = ""
        For Indice = Len(Información) To 1 Step -3
            ResultLL = Val(Mid(Información, Indice - 2, 3)) + ValorLL
            Encriptado = Format(ResultLL, "000") + Encriptado
            ValorLL = ExtraeDigito(ResultLL)
        Next

        ' The key is always 101 to 199, so the "00" format still writes three digits, which
        ' DesEncripta reads back as the last triplet.
        Encriptado = Encriptado + Format(Aleatorio, "00")

        ' With ResultadoNumerico set, the digit string is returned as is, for example "071123"
        ' rather than "G{".
        If ResultadoNumerico = False Then

            Encriptado = ArmaCadenaParaDesEncriptado(Encriptado)

        End If

        Return Encriptado

    End Function

    Private Function DesEncripta(ByVal Informacion As String, ByVal ResultadoNumerico As Boolean) As String
        Dim Aleatorio As Long
        Dim Indice As Integer
        Dim TamCadena As Integer
        Dim ValorLL As Long, ValorLLTMP As Long
        Dim DigitoLL As Long
        Dim Desencriptado As String


        If Len(Informacion) < 1 Then
            DesEncripta = "123"
            Exit Function
        End If

        ' Numeric input is used directly as digits; otherwise each character is first expanded to
        ' its three-digit code.
        If ResultadoNumerico = False Then
            Informacion = ArmaCadenaParaEncriptado(Informacion)
        End If

        TamCadena = Len(Informacion)
        Aleatorio = Val(Mid(Informacion, TamCadena - 2, 3))


        DigitoLL = ExtraeDigito(Aleatorio)
        ValorLL = DigitoLL
        Desencriptado = ""

        ' Same right-to-left subtraction as in EncriptacionURLWEB, with the same check on
        ' positions below 3.
        For Indice = Len(Informacion) - 3 To 1 Step -3

            If Indice < 3 Then
                DesEncripta = "123"
                Exit For
            End If

            ValorLLTMP = Val(Mid(Informacion, Indice - 2, 3)) - ValorLL
            Desencriptado = Format(ValorLLTMP, "000") + Desencriptado
            ValorLL = ExtraeDigito(Val(Mid(Informacion, Indice - 2, 3)))

        Next

        Return Desencriptado

    End Function

    ''' <summary>
    ''' Same digital root as in EncriptacionURLWEB, so 71 gives 8.
    ''' </summary>
    Private Function ExtraeDigito(ByVal Cantidad As Long) As Integer
        Dim Resultado As Long
        Dim Agregado As String
        Dim Indice As Integer

        Agregado = Trim(Str(Cantidad))
        Do
            Indice = 1
            Resultado = 0
            While Indice <= Len(Agregado)
                Resultado += Val(Mid(Agregado, Indice, 1))
                Indice = Indice + 1
            End While
            Agregado = Trim(Str(Resultado))

            If Len(Agregado) = 1 Then
                ExtraeDigito = Resultado
                Exit Function
            End If
        Loop

    End Function


End Class
