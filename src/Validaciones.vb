Imports System.Text.RegularExpressions
Public Class Validaciones

#Region "Verifica Estructura y Contenido en DATASET"
    '-----------------------------------------------------------------------------------------
    'OBJETIVO:          Verificar que exista Información en Un DataSet
    'ENTRADA DE DATOS:  Dataset, Nombre o Número de Tabla (Full o Paginada)
    'REGRESA:           True/False
    Public Function ExisteInfoEnDATASET(ByVal ds_Informacion As DataSet, ByVal int_NoTabla As Object) As Boolean
        If IsNumeric(int_NoTabla) Then int_NoTabla = CInt(int_NoTabla)
        If Not ds_Informacion Is Nothing Then
            If ds_Informacion.Tables.Count > If(IsNumeric(int_NoTabla), int_NoTabla, 0) Then
                If Not ds_Informacion.Tables(int_NoTabla) Is Nothing Then
                    If ds_Informacion.Tables(int_NoTabla).Rows.Count > 0 Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    'OBJETIVO:          Verificar la Existencia de un Campo ( Usar cuando el Cmd haga PAGING)
    'ENTRADA DE DATOS:  Dataset, Número de Tabla (Full o Paginada), Nombre del Campo
    'REGRESA:           True/False
    Public Function VerificaExistenciaCampo(ByVal Ds_General As DataSet, ByVal str_Tabla As String, ByVal Str_Campo As String) As Boolean
        Dim bl_Existe As Boolean
        Dim varTabla
        If IsNumeric(str_Tabla) Then
            varTabla = CType(str_Tabla, Integer)
        Else
            varTabla = str_Tabla
        End If
        Try
            If Len(Ds_General.Tables(varTabla).Rows(0).Item(Str_Campo)) <> 0 Then
                bl_Existe = True
            End If
        Catch ex As Exception
            bl_Existe = False
        End Try
        Return bl_Existe
    End Function
#End Region

#Region "Validaciones de Cantidad"
    'OBJETIVO            : Validar una Cantidad antes de ejecutar una Consulta, etc.
    'ENTRADA DE DATOS    : Cadena con Cantidad, Valida Cantidad CERO (True/False), 
    '                      Valida Cantidad Negativa (True/False, Valida Punto Decimal (True/False)
    'REGRESA             : Arreglo con Código de Anteponer Formatos, Estado y Descripción del Error
    '                      "1" con "--" si todo correcto, "0" ó "-1" con Descripción si hubiera error
    Public Function ValidaCantidad(ByVal str_Cantidad As String, ByVal bl_ValidaCero As Boolean, ByVal bl_ValidaNegativos As Boolean, ByVal bl_ValidaPuntoDecimal As Boolean) As String()
        Dim str_Estado(2) As String
        str_Estado(0) = "1" : str_Estado(1) = "--"
        str_Estado = ValidacionCantidad(str_Cantidad, bl_ValidaCero, bl_ValidaNegativos, bl_ValidaPuntoDecimal, True)
        Return str_Estado
    End Function

    Public Function ValidaCantidad(ByVal str_Cantidad As String, ByVal bl_ValidaCero As Boolean, ByVal bl_ValidaNegativos As Boolean, ByVal bl_ValidaPuntoDecimal As Boolean, ByVal bl_ValidaEspacio As Boolean) As String()
        Dim str_Estado(2) As String
        str_Estado(0) = "1" : str_Estado(1) = "--"
        str_Estado = ValidacionCantidad(str_Cantidad, bl_ValidaCero, bl_ValidaNegativos, bl_ValidaPuntoDecimal, bl_ValidaEspacio)
        Return str_Estado
    End Function

    Private Function ValidacionCantidad(ByVal str_Cantidad As String, ByVal bl_ValidaCero As Boolean, ByVal bl_ValidaNegativos As Boolean, ByVal bl_ValidaPuntoDecimal As Boolean, ByVal bl_ValidaEspacio As Boolean) As String()
        Dim str_Estado(2) As String
        Dim int_Posicion As Integer
        str_Estado(0) = "1" : str_Estado(1) = "--"
        Dim int_Paso As Integer = 1
        Do
            Select Case int_Paso
                Case 1 'Verifica que exista Cantidad
                    If bl_ValidaEspacio Then
                        If str_Cantidad = "" Then
                            str_Estado(0) = "-1" : str_Estado(1) = "Debe Existir Cantidad"
                            int_Paso = 0
                        Else
                            int_Paso += 1
                        End If
                    Else
                        int_Paso += 1
                    End If
                Case 2 'Verifica que Cantidad sea diferente de CERO
                    If bl_ValidaCero Then
                        If IsNumeric(str_Cantidad) AndAlso CDbl(str_Cantidad) = 0 Then
                            str_Estado(0) = "-1" : str_Estado(1) = "Cantidad CERO Invalida"
                            int_Paso = 0
                        Else
                            int_Paso += 1
                        End If
                    Else
                        int_Paso += 1
                    End If
                Case 3 'Verifica que Cantidad sea NUMERICA
                    If Not IsNumeric(str_Cantidad) Then
                        str_Estado(0) = "-1" : str_Estado(1) = "Cantidad Invalida"
                        int_Paso = 0
                    Else
                        int_Paso += 1
                    End If
                Case 4 'Verifica que Cantidad NO sea NEGATIVA
                    If bl_ValidaNegativos Then
                        If Val(str_Cantidad) < 0 Then
                            str_Estado(0) = "-1" : str_Estado(1) = "Cantidades Negativas Invalidas"
                            int_Paso = 0
                        Else
                            int_Paso += 1
                        End If
                    Else
                        int_Paso += 1
                    End If
                Case 5 'Verifica que Cantidad NO sea NEGATIVA
                    If bl_ValidaNegativos Then
                        int_Posicion = InStr(str_Cantidad, "-")
                        If int_Posicion > 0 Then
                            str_Estado(0) = "-1" : str_Estado(1) = "Cantidades Negativas Invalidas"
                            int_Paso = 0
                        Else
                            int_Paso += 1
                        End If
                    Else
                        int_Paso += 1
                    End If
                Case 6 'Verifica que Cantidad NO tenga PUNTO DECIMAL
                    If bl_ValidaPuntoDecimal Then
                        int_Posicion = InStr(str_Cantidad, ".")
                        If int_Posicion > 0 Then
                            str_Estado(0) = "-1" : str_Estado(1) = "La Cantidad no debe tener Punto Decimal"
                        End If
                    End If
                    int_Paso = 0
                Case 0
                    Exit Do
            End Select
        Loop
        Return str_Estado
    End Function
#End Region

#Region "Verifica la Existencia de Errores en DataSet"
    'OBJETIVO            : Verificar la Existencia de Errores en un DataSet (Renglón. 0)
    'ENTRADA DE DATOS    : Dataset, Tabla
    'VALORES DE RETORNO  : Si hubiera Error se Devuelve Descripción del Error
    '                      Si hubiera Error se Devuelve ARROBA (@)
    Public Function Valida_Existencia_Errores(ByVal Ds_Informacion As DataSet, ByVal int_NoTabla As Integer) As String
        ' este proceso valida si fue cancelado desde la BD
        If ExisteInfoEnDATASET(Ds_Informacion, int_NoTabla) Then
            If VerificaExistenciaCampo(Ds_Informacion, int_NoTabla, "DSCANCELADO") Then
                If Val(Ds_Informacion.Tables(int_NoTabla).Rows(0).Item("DSCANCELADO")) <> 1 Then
                    Return "ERROR: " & Ds_Informacion.Tables(int_NoTabla).Rows(0).Item("DSDESCERROR")
                End If
            Else
                Return "Operación NO Existosa. Sw no contiene Campo de Error (DSCANCELADO)"
            End If
        End If
        Return "@"
    End Function

    Public Function VerificaExistenciaCampoError(ByVal MyDataSet As DataSet) As DataSet
        '2008-04-23 13:38 Modif
        Dim Validar As New Validaciones
        If Validar.ExisteInfoEnDATASET(MyDataSet, "0") Then
            'Agrega el campo si es que el Procedimiento Almacenado no existe.
            If Not Validar.VerificaExistenciaCampo(MyDataSet, "0", "DsCancelado") Then
                If Not Validar.VerificaExistenciaCampo(MyDataSet, "0", "DSCANCELADO") Then
                    If Not MyDataSet.Tables(0).Columns.Contains("DsCancelado") Then MyDataSet.Tables(0).Columns.Add("DsCancelado", GetType(System.String))
                    MyDataSet.Tables(0).Rows(0).Item("DsCancelado") = "1"
                End If
            End If
        Else
            If MyDataSet Is Nothing Then
                Return CreaCampoError()
            Else
                If MyDataSet.Tables.Count = 0 Then
                    Return CreaCampoError()
                ElseIf Not MyDataSet.Tables(0).Columns.Contains("DsCancelado") Then
                    MyDataSet.Tables(0).Columns.Add("DsCancelado", GetType(System.String))
                End If
            End If
        End If

        Return MyDataSet
    End Function

    'OBJETIVO:          Crea DataSet para forzar (o simular) un error y poder 
    'ENTRADA DE DATOS:  Texto en Cancelado (1, 0 ó -1) y Descripcion del Error
    'REGRESA:           DataSet
    Public Function CreaDataSetError(ByVal str_Cancelado As String, ByVal str_Descripcion As String) As DataSet
        Dim MyDataRow As DataRow
        Dim MyDataSet As New DataSet
        Dim MyDataTable As New DataTable()

        MyDataTable.Columns.Add("DsCancelado", GetType(System.String))
        MyDataTable.Columns.Add("DsDescError", GetType(System.String))
        MyDataSet.Tables.Add(MyDataTable)
        MyDataRow = MyDataSet.Tables(0).NewRow()
        MyDataRow("DsCancelado") = str_Cancelado
        MyDataRow("DsDescError") = str_Descripcion
        MyDataSet.Tables(0).Rows.Add(MyDataRow)
        Return MyDataSet
    End Function

    Private Function CreaCampoError() As DataSet
        Dim MyDataSet As New DataSet
        Dim MyDataTable As New DataTable()

        MyDataTable.Columns.Add("DsCancelado", GetType(System.String))
        MyDataTable.Columns.Add("DsDescError", GetType(System.String))
        MyDataSet.Tables.Add(MyDataTable)
        Return MyDataSet
    End Function
#End Region

#Region "Eliminar Nulos"
    'OBJETIVO:          Reemplaza todos los Nulos con algún valor. Para que pueda usarse el Paging
    Public Function Eliminar_Nulos_En_Dataset(ByVal ds_General As DataSet, ByVal str_Tabla As String) As DataSet
        Dim dc_Columnas As DataColumn, dr_Row As DataRow
        Dim str_ColumnDataType As String
        Dim varTablas
        If IsNumeric(str_Tabla) Then
            varTablas = CType(str_Tabla, Integer)
        Else
            varTablas = str_Tabla
        End If
        For Each dr_Row In ds_General.Tables(varTablas).Rows
            For Each dc_Columnas In ds_General.Tables(varTablas).Columns
                'Si encuentra un valor Nulo, busca campo y lo pone CERO
                If dr_Row.IsNull(dc_Columnas.ColumnName) Then
                    str_ColumnDataType = dc_Columnas.DataType.Name
                    Select Case str_ColumnDataType


                        Case "Decimal", "Int32", "Double", "Single", "Float", "Byte"
                            dr_Row.Item(dc_Columnas.ColumnName) = 0

                            'Campos de Texto
                        Case "String", "Char", "nVarChar", "Memo", "Short"
                            dr_Row.Item(dc_Columnas.ColumnName) = " "

                        Case "DateTime"
                            dr_Row.Item(dc_Columnas.ColumnName) = "01/01/1900"

                        Case "Boolean"
                            dr_Row.Item(dc_Columnas.ColumnName) = "False"

                    End Select
                End If
            Next
        Next
        Return (ds_General)
    End Function
#End Region

#Region "Existencia de Campo y Retornar Valor de Campo en Datset"

    'OBJETIVO           : Buscar si existe Informacion en Dataset (Similar a Buscar Sentinela)
    'ENTRADA DE DATOS   : Dataset, Número de Tabla (Full o Paginada), Campo de Búsqueda
    '                     Información de Búsqueda (Sentinela)
    'REGRESA            : True si existe, False si no existe
    Public Function ExisteElementoEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal Campo_En_DataSet As String, ByVal Informacion_Busqueda As String) As Boolean
        Dim iIndex As Integer
        Dim varTablas
        If IsNumeric(str_Tabla) Then
            varTablas = CType(str_Tabla, Integer)
        Else
            varTablas = str_Tabla
        End If

        For iIndex = 1 To ds_General.Tables(varTablas).Rows.Count
            If Not ds_General.Tables(varTablas).Rows(iIndex - 1).IsNull(Campo_En_DataSet) AndAlso ds_General.Tables(varTablas).Rows(iIndex - 1).Item(Campo_En_DataSet) = Informacion_Busqueda Then
                Return True
            End If
        Next
        Return False
    End Function

    'OBJETIVO           : Buscar si existe Información en Dataset y si existe Retornar valor
    'ENTRADA DE DATOS   : Dataset, Número de Tabla (Full o Paginada), Campo de Búsqueda, 
    '                     Información de Búsqueda (Sentinela), Campo informacion en DataSet a Retornar
    'REGRESA            : Valor del Campo en el Dataset
    Public Function RetornaValorEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal CampoBusqueda_En_DataSet As String, ByVal Informacion_Busqueda As String, ByVal CampoInformacion_En_DataSet As String) As String
        Try
            Dim iIndex As Integer
            Dim varTablas
            If IsNumeric(str_Tabla) Then
                varTablas = CType(str_Tabla, Integer)
            Else
                varTablas = str_Tabla
            End If

            For iIndex = 1 To ds_General.Tables(varTablas).Rows.Count
                If Not ds_General.Tables(varTablas).Rows(iIndex - 1).IsNull(CampoBusqueda_En_DataSet) AndAlso ds_General.Tables(varTablas).Rows(iIndex - 1).Item(CampoBusqueda_En_DataSet) = Informacion_Busqueda Then
                    Return ds_General.Tables(varTablas).Rows(iIndex - 1).Item(CampoInformacion_En_DataSet)
                End If
            Next
            Return "--"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
#End Region

#Region "Validaciones de Correos Email y Urls, Caracteres Especiales, RFC"
    'OBJETIVO           : Validar una Dirección de Correo Electrónico
    'ENTRADA DE DATOS   : Cadena a Validar
    'VALOR DE RETORNO   : True si pasa la validación, False si no la pasa
    Public Function Valida_Email(ByVal Cadena_a_Validar As String) As Boolean
        Return Regex.IsMatch(Cadena_a_Validar, _
                "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")
    End Function

    'OBJETIVO           : Validar una Dirección Web
    'ENTRADA DE DATOS   : Cadena a Validar
    'VALOR DE RETORNO   : True si pasa la validación, False si no la pasa
    Public Function Valida_Url(ByVal Cadena_a_Validar As String) As Boolean
        Return Regex.IsMatch(Cadena_a_Validar, "http(s)?://([\w-]+\.)+[\w-]+(/[\w- ./?%&=]*)?")
    End Function

    'OBJETIVO           : Validar que la Cadena sea de Caracteres Alfanuméricos
    'ENTRADA DE DATOS   : Cadena a Validar
    'VALOR DE RETORNO   : True si pasa la validación, False si no la pasa
    Public Function Valida_CaracteresEspeciales(ByVal Cadena_a_Validar As String) As Boolean
        Return Regex.IsMatch(Cadena_a_Validar, "^[a-zA-Z0-9ñÑáéíóúÁÉÍÓÚ]+$")
    End Function

    'OBJETIVO           : Validar un RFC, ya sea Física o Jurídica
    'ENTRADA DE DATOS   : Cadena a Validar
    'VALOR DE RETORNO   : True si pasa la validación, False si no la pasa
    Public Function Valida_RFC(ByVal Cadena_a_Validar As String) As Boolean
        Return Regex.IsMatch(Cadena_a_Validar, "^[a-zA-Z]{3,4}(\d{6})((\D|\d){3})?$")
    End Function

#End Region

#Region "Validaciones de Fechas y Horas"

    'OBJETIVO           : Validar que la Fecha que existe sea real. "Feha Misma".
    '                     Valida que Día, Mes y Año sean correctos en calendario
    'ENTRADA DE DATOS   : Día, Mes y Año separados con DIAGONALES
    'VALOR DE RETORNO   : True si pasa la validación, False si no la pasa
    Public Function ValidaFecha(ByVal Dia As String, ByVal Mes As String, ByVal Anio As String) As Boolean
        Dim str_Fecha As String
        Try
            If Dia <> "" And Mes <> "" And Anio <> "" Then
                If IsNumeric(Dia) And IsNumeric(Mes) And IsNumeric(Anio) Then
                    str_Fecha = Dia & "/" & Mes & "/" & Anio
                    If IsDate(str_Fecha) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    'OBJETIVO           : Validar que la Fecha o Fechas que existan sean reales.
    '                     En caso de 2 Fechas, valida que la Primera Fecha
    '                     sea de igual o menor valor que la segunda.
    'ENTRADA DE DATOS   : Dos cadenas de texto con las fechas a validar.
    'VALOR DE RETORNO   : Devuelve Arreglo de String. En el primer Índice devuelve un valor
    '                     de "0" si no paso la validación; en el Segundo Índice devuelve
    '                     el Error. Si paso la validación todo el Arreglo devuelve "1" y "OK" 
    Public Function Valida_Fechas(ByVal sFecha As String) As String()
        Return Validacion_De_Fechas(sFecha, "--", False)
    End Function

    Public Function Valida_Fechas(ByVal sFechaIni As String, ByVal sFechaFin As String, ByVal PermitirIgualdad As Boolean) As String()
        Return Validacion_De_Fechas(sFechaIni, sFechaFin, PermitirIgualdad)
    End Function

    Private Function Validacion_De_Fechas(ByVal sFechaIni As String, ByVal sFechaFin As String, ByVal PermitirIgualdad As Boolean) As String()
        Dim sError(2) As String
        Dim dtFechaIni, dtFechaFin As Date
        Try
            If IsDate(sFechaIni) Then
                sError(0) = "1" : sError(1) = "OK"
            Else
                sError(0) = "0" : If sFechaFin = "--" Then sError(1) = "Formato de Fecha Incorrecta" Else sError(1) = "Formato de la Primera Fecha Incorrecta"
                Return sError
            End If
            dtFechaIni = Convert.ToDateTime(sFechaIni)
        Catch ex As Exception
            sError(0) = "0" : sError(1) = ex.Message
            Return sError
        End Try
        If sFechaFin <> "--" Then
            Try
                If IsDate(sFechaFin) Then
                    sError(0) = "1" : sError(1) = "OK"
                Else
                    sError(0) = "-1" : sError(1) = "Formato de la Segunda Fecha Incorrecta"
                    Return sError
                End If
                dtFechaFin = Convert.ToDateTime(sFechaFin)
            Catch ex As Exception
                sError(0) = "-1" : sError(1) = ex.Message
                Return sError
            End Try
        End If
        If sFechaFin <> "--" Then
            Try
                If dtFechaIni > dtFechaFin Then
                    sError(0) = "-2" : sError(1) = "Primera Fecha es mayor a la Segunda Fecha"
                    Return sError
                Else
                    sError(0) = "1" : sError(1) = "OK"
                End If
            Catch ex As Exception
                sError(0) = "-2" : sError(1) = ex.Message
                Return sError
            End Try
            If Not PermitirIgualdad Then
                If dtFechaIni = dtFechaFin Then
                    sError(0) = "-3" : sError(1) = "Fecha iguales "
                    Return sError
                Else
                    sError(0) = "1" : sError(1) = "OK"
                End If
            End If
        End If
        Return sError
    End Function

    Public Function Valida_Horas(ByVal sHora As String) As String()
        Return Validacion_De_Horas(sHora, "--", False)
    End Function
    Public Function Valida_Horas(ByVal sHoraIni As String, ByVal sHoraFin As String, ByVal PermitirIgualdad As Boolean) As String()
        Return Validacion_De_Horas(sHoraIni, sHoraFin, PermitirIgualdad)
    End Function
    Private Function Validacion_De_Horas(ByVal sHoraIni As String, ByVal sHoraFin As String, ByVal PermitirIgualdad As Boolean) As String()
        Dim sError(2) As String
        Dim dtHoraIni, dtHoraFin As Date
        Try
            If IsDate(sHoraIni) Then
                sError(0) = "1" : sError(1) = "OK"
            Else
                sError(0) = "0" : If sHoraFin = "--" Then sError(1) = "Formato de Hora Incorrecta" Else sError(1) = "Formato de la Primera Hora Incorrecta"
                Return sError
            End If
            dtHoraIni = Convert.ToDateTime(sHoraIni)
        Catch ex As Exception
            sError(0) = "0" : sError(1) = ex.Message
            Return sError
        End Try
        If sHoraFin <> "--" Then
            Try
                If IsDate(sHoraFin) Then
                    sError(0) = "1" : sError(1) = "OK"

                Else
                    sError(0) = "-1" : sError(1) = "Formato de la Segunda Hora Incorrecta"
                    Return sError
                End If
                dtHoraFin = Convert.ToDateTime(sHoraFin)
            Catch ex As Exception
                sError(0) = "-1" : sError(1) = ex.Message
                Return sError
            End Try
        End If
        If sHoraFin <> "--" Then

            Try
                If dtHoraIni > dtHoraFin Then
                    sError(0) = "-2" : sError(1) = "Primera Hora es mayor a la Segunda Hora"
                    Return sError
                Else
                    sError(0) = "1" : sError(1) = "OK"
                End If
            Catch ex As Exception
                sError(0) = "-2" : sError(1) = ex.Message
                Return sError
            End Try

            If Not PermitirIgualdad Then
                If dtHoraIni = dtHoraFin Then
                    sError(0) = "-3" : sError(1) = "Horas iguales "
                    Return sError
                Else
                    sError(0) = "1" : sError(1) = "OK"
                End If
            End If
        End If
        Return sError
    End Function
#End Region

End Class
