' Stand-in for SQL Server (not available here). A listener on 127.0.0.1 that speaks just enough
' TDS for System.Data.SqlClient to log in, send text batches and read the answers; each batch runs
' on SQLite (Mono.Data.Sqlite), in one database file for each Initial Catalog named at login.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Mono.Data.Sqlite

Public Class ServidorSql

    Private ReadOnly oEscucha As TcpListener
    Private ReadOnly sCarpeta As String

    ''' Las bases quedan en sCarpetaBases, como <Initial Catalog>.db.
    Public Sub New(ByVal iPuerto As Integer, ByVal sCarpetaBases As String)
        oEscucha = New TcpListener(IPAddress.Loopback, iPuerto)
        sCarpeta = sCarpetaBases
    End Sub

    Public Sub Iniciar()
        oEscucha.Start()
        Dim hilo As New Thread(AddressOf Aceptar)
        hilo.IsBackground = True
        hilo.Start()
    End Sub

    Public Sub Detener()
        oEscucha.Stop()
    End Sub

    Private Sub Aceptar()
        Try
            Do
                Dim hilo As New Thread(AddressOf Atender)
                hilo.IsBackground = True
                hilo.Start(oEscucha.AcceptTcpClient())
            Loop
        Catch ex As SocketException
            ' Detener cerró el listener.
        End Try
    End Sub

    Private Sub Atender(ByVal oCliente As Object)
        Dim red As NetworkStream = CType(oCliente, TcpClient).GetStream()
        Dim oBase As SqliteConnection = Nothing
        Dim tipo As Byte
        Try
            Do
                Dim mensaje As Byte() = LeerMensaje(red, tipo)
                If mensaje Is Nothing Then Exit Do
                Dim t As New BinaryWriter(New MemoryStream)
                Select Case tipo
                    ' The reply is fixed and ignores what the client asked for, so encryption is
                    ' never used; a real SQL Server can negotiate TLS here.
                    Case &H12 'PRELOGIN: sin cifrado
                        t.Write(New Byte() {0, 0, &H1A, 0, 6, 1, 0, &H20, 0, 1, 2, 0, &H21, 0, 1, 3, 0, &H22, 0, 0, _
                                            4, 0, &H22, 0, 1, &HFF, &HF, 0, 7, &HD0, 0, 0, 2, 0, 0})
                    Case &H10 'LOGIN7
                        ' Any user and password are accepted without a check, unlike SQL Server.
                        ' With no Initial Catalog it opens master.db in the folder rather than the
                        ' login's default database.
                        oBase = New SqliteConnection("Data Source=" & Path.Combine(sCarpeta, Catalogo(mensaje) & ".db"))
                        oBase.Open()
                        EscribirLogin(t)
                    Case &H1 'SQL batch, tras ALL_HEADERS
                        Dim iSaltar As Integer = BitConverter.ToInt32(mensaje, 0)
                        ' The batch text is executed as SQLite SQL, so T-SQL that SQLite does not
                        ' understand fails here even though SQL Server would run it.
                        EjecutarLote(t, oBase, Encoding.Unicode.GetString(mensaje, iSaltar, mensaje.Length - iSaltar))
                    Case &H6 'ATTENTION
                        Done(t, &H20, 0, 0)
                    Case Else
                        Done(t, 0, 0, 0)
                End Select
                Enviar(red, CType(t.BaseStream, MemoryStream).ToArray())
            Loop
        Catch ex As IOException
            ' El cliente cerró la conexión.
        Finally
            If oBase IsNot Nothing Then oBase.Close()
            CType(oCliente, TcpClient).Close()
        End Try
    End Sub

    Private Function LeerMensaje(ByVal red As Stream, ByRef tipo As Byte) As Byte()
        Dim cuerpo As New MemoryStream
        Dim cabecera(7) As Byte
        Do
            If Not LeerExacto(red, cabecera) Then Return Nothing
            tipo = cabecera(0)
            Dim datos(cabecera(2) * 256 + cabecera(3) - 9) As Byte
            If Not LeerExacto(red, datos) Then Return Nothing
            cuerpo.Write(datos, 0, datos.Length)
        Loop Until (cabecera(1) And 1) = 1
        Return cuerpo.ToArray()
    End Function

    Private Function LeerExacto(ByVal red As Stream, ByVal buffer As Byte()) As Boolean
        Dim iLeidos As Integer = 0
        While iLeidos < buffer.Length
            Dim n As Integer = red.Read(buffer, iLeidos, buffer.Length - iLeidos)
            If n = 0 Then Return False
            iLeidos += n
        End While
        Return True
    End Function

    Private Sub Enviar(ByVal red As Stream, ByVal cuerpo As Byte())
        Dim iPos As Integer = 0, iPaquete As Integer = 1
        Do
            Dim n As Integer = Math.Min(4088, cuerpo.Length - iPos)
            Dim paquete(n + 7) As Byte
            paquete(0) = 4
            paquete(1) = If(iPos + n >= cuerpo.Length, 1, 0)
            paquete(2) = (n + 8) \ 256 : paquete(3) = (n + 8) Mod 256
            paquete(6) = iPaquete Mod 256
            Array.Copy(cuerpo, iPos, paquete, 8, n)
            red.Write(paquete, 0, paquete.Length)
            iPos += n : iPaquete += 1
        Loop While iPos < cuerpo.Length
    End Sub

    Private Function Catalogo(ByVal login As Byte()) As String
        Dim iInicio As Integer = BitConverter.ToUInt16(login, 68)
        Dim iLargo As Integer = BitConverter.ToUInt16(login, 70)
        If iLargo = 0 Then Return "master"
        Return Encoding.Unicode.GetString(login, iInicio, iLargo * 2)
    End Function

    Private Sub EscribirLogin(ByVal t As BinaryWriter)
        Const sPrograma As String = "ServidorSql"
        ' ENVCHANGE de collation y de tamaño de paquete, LOGINACK y DONE.
        t.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0})
        t.Write(New Byte() {&HE3, &H13, 0, 4})
        BVarChar(t, "8000") : BVarChar(t, "4096")
        t.Write(CByte(&HAD)) : t.Write(CShort(10 + sPrograma.Length * 2))
        t.Write(New Byte() {1, &H74, 0, 0, 4})
        BVarChar(t, sPrograma)
        t.Write(New Byte() {&HF, 0, 7, &HD0})
        Done(t, 0, 0, 0)
    End Sub

    Private Sub EjecutarLote(ByVal t As BinaryWriter, ByVal oBase As SqliteConnection, ByVal sLote As String)
        Dim sentencias As List(Of String) = Separar(sLote)
        If sentencias.Count = 0 Then Done(t, 0, 0, 0)
        For i As Integer = 0 To sentencias.Count - 1
            Dim iMas As Integer = If(i < sentencias.Count - 1, 1, 0)
            Try
                Using oCmd As New SqliteCommand(sentencias(i), oBase), oLector As SqliteDataReader = oCmd.ExecuteReader()
                    If oLector.FieldCount > 0 Then
                        Done(t, &H10 Or iMas, &HC1, EscribirResultado(t, oLector))
                    Else
                        Select Case Left(sentencias(i), 6).ToUpperInvariant()
                            Case "INSERT" : Done(t, &H10 Or iMas, &HC3, oLector.RecordsAffected)
                            Case "DELETE" : Done(t, &H10 Or iMas, &HC4, oLector.RecordsAffected)
                            Case "UPDATE" : Done(t, &H10 Or iMas, &HC5, oLector.RecordsAffected)
                            Case Else : Done(t, iMas, 0, 0)
                        End Select
                    End If
                End Using
            Catch ex As Exception
                ' Every failure is reported as error number 50000, state 1, class 16, with
                ' SQLite's own message text, not SQL Server's numbers and messages.
                EscribirError(t, ex.Message)
                Done(t, 2, 0, 0)
                Exit For
            End Try
        Next
    End Sub

    ' Parte el lote en sus sentencias, en cada ";" que no esté dentro de un texto entre comillas.
    Private Function Separar(ByVal sLote As String) As List(Of String)
        Dim sentencias As New List(Of String)
        Dim iInicio As Integer = 0, bEnTexto As Boolean = False
        For i As Integer = 0 To sLote.Length
            If i = sLote.Length OrElse (sLote(i) = ";"c AndAlso Not bEnTexto) Then
                Dim sSentencia As String = sLote.Substring(iInicio, i - iInicio).Trim()
                If sSentencia.Length > 0 Then sentencias.Add(sSentencia)
                iInicio = i + 1
            ElseIf sLote(i) = "'"c Then
                bEnTexto = Not bEnTexto
            End If
        Next
        Return sentencias
    End Function

    ' Tipos de columna, en orden: 4 INTN Int32, 8 INTN Int64, &H6D FLTN, &HE7 NVARCHAR.
    Private Function EscribirResultado(ByVal t As BinaryWriter, ByVal oLector As SqliteDataReader) As Integer
        Dim filas As New List(Of Object())
        While oLector.Read()
            Dim valores(oLector.FieldCount - 1) As Object
            oLector.GetValues(valores)
            filas.Add(valores)
        End While
        ' Column types come from the values actually read, not from declared types, so only int,
        ' bigint, float and nvarchar ever appear. A decimal literal such as 2.5 arrives as float,
        ' where SQL Server would send numeric.
        Dim tipos(oLector.FieldCount - 1) As Byte
        t.Write(CByte(&H81)) : t.Write(CShort(oLector.FieldCount))
        For c As Integer = 0 To oLector.FieldCount - 1
            For Each valores As Object() In filas
                If TypeOf valores(c) Is Long Then
                    Dim lValor As Long = valores(c)
                    tipos(c) = Math.Max(tipos(c), If(lValor >= Integer.MinValue AndAlso lValor <= Integer.MaxValue, 4, 8))
                ElseIf TypeOf valores(c) Is Double Then
                    tipos(c) = Math.Max(tipos(c), &H6D)
                ElseIf Not IsDBNull(valores(c)) Then
                    tipos(c) = &HE7
                End If
            Next
            If tipos(c) = 0 Then tipos(c) = &HE7
            t.Write(0) : t.Write(CShort(9))
            Select Case tipos(c)
                Case 4, 8 : t.Write(CByte(&H26)) : t.Write(tipos(c))
                Case &H6D : t.Write(New Byte() {&H6D, 8})
                Case Else : t.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
            End Select
            BVarChar(t, oLector.GetName(c))
        Next
        For Each valores As Object() In filas
            t.Write(CByte(&HD1))
            For c As Integer = 0 To valores.Length - 1
                If IsDBNull(valores(c)) Then
                    If tipos(c) = &HE7 Then t.Write(CShort(-1)) Else t.Write(CByte(0))
                ElseIf tipos(c) = 4 Then
                    t.Write(CByte(4)) : t.Write(CInt(valores(c)))
                ElseIf tipos(c) = 8 Then
                    t.Write(CByte(8)) : t.Write(CLng(valores(c)))
                ElseIf tipos(c) = &H6D Then
                    t.Write(CByte(8)) : t.Write(CDbl(valores(c)))
                Else
                    Dim texto As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(valores(c), CultureInfo.InvariantCulture))
                    t.Write(CShort(texto.Length)) : t.Write(texto)
                End If
            Next
        Next
        Return filas.Count
    End Function

    Private Sub EscribirError(ByVal t As BinaryWriter, ByVal sMensaje As String)
        Const sServidor As String = "ServidorSql"
        t.Write(CByte(&HAA)) : t.Write(CShort(15 + (sMensaje.Length + sServidor.Length) * 2))
        t.Write(50000) : t.Write(CByte(1)) : t.Write(CByte(16))
        t.Write(CShort(sMensaje.Length)) : t.Write(Encoding.Unicode.GetBytes(sMensaje))
        BVarChar(t, sServidor) : BVarChar(t, "")
        t.Write(0)
    End Sub

    Private Sub Done(ByVal t As BinaryWriter, ByVal iEstado As Integer, ByVal iComando As Integer, ByVal lFilas As Long)
        t.Write(CByte(&HFD)) : t.Write(CShort(iEstado)) : t.Write(CShort(iComando)) : t.Write(lFilas)
    End Sub

    Private Sub BVarChar(ByVal t As BinaryWriter, ByVal sTexto As String)
        t.Write(CByte(sTexto.Length)) : t.Write(Encoding.Unicode.GetBytes(sTexto))
    End Sub

End Class

Module Programa

    ' ServidorSql.exe [puerto (1433)] [carpeta de las bases (la actual)]
    Sub Main(ByVal args As String())
        Dim iPuerto As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        Dim sCarpeta As String = If(args.Length > 1, args(1), Environment.CurrentDirectory)
        Dim oServidor As New ServidorSql(iPuerto, sCarpeta)
        oServidor.Iniciar()
        Console.WriteLine("ServidorSql en 127.0.0.1:" & iPuerto & ", bases en " & sCarpeta)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
