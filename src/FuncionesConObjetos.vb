Imports MyClsConnection

Public Class FuncionesConObjetos

    ''' <summary>
    ''' Returns "" on success or a message for the user; the grid is rebound only on success.
    ''' </summary>
    Public Function BuscarInformacion(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal dg_General As Web.UI.WebControls.DataGrid, ByVal str_ValorBuscar As String, ByVal str_CampoBuscar As String) As String

        Dim v_Validaciones As New Validaciones

        Dim v_Tabla
        Dim dvw As DataView

        'obtengo la tabla del ds_General
        If IsNumeric(str_Tabla) Then
            ' v_Tabla is late-bound so Tables() picks by index for numeric input and by name
            ' otherwise.
            v_Tabla = CInt(str_Tabla)
        Else
            v_Tabla = str_Tabla
        End If

        'hago las validaciones requeridas
        'valido que existe informacion en el DS
        If v_Validaciones.ExisteInfoEnDATASET(ds_General, v_Tabla) Then

            dvw = ds_General.Tables(v_Tabla).DefaultView

            'valido que el campo a buscar no sea --Todos--
            Select Case str_CampoBuscar
                Case "--Todos--"
                    ' An empty RowFilter clears any earlier filter and shows every row.
                    str_ValorBuscar = ""
                Case Else
                    'valido que el valor a buscar sea del mismo tipo de dato que el campo que esta buscando
                    Dim str_TipoCampo As String
                    'recupero le tipo de campo a buscar
                    str_TipoCampo = ds_General.Tables(v_Tabla).Columns(str_CampoBuscar).DataType.Name
                    Select Case str_TipoCampo
                        Case "Decimal", "Int32", "Int16", "Int64", "Double", "Single"
                            If IsNumeric(str_ValorBuscar) = False Then
                                Return "Debe Ingresar un valor númerico"
                            End If
                            ' The thousands separators and "$" are stripped and the decimals kept:
                            ' "$1,234.50" becomes "1234.50".
                            str_ValorBuscar = str_ValorBuscar.Replace(",", "")
                            str_ValorBuscar = str_ValorBuscar.Replace("$", "")
                            str_ValorBuscar = str_CampoBuscar & " = " & str_ValorBuscar

                        Case "String"
                            ' Single quotes are doubled so the value stays one string literal; the
                            ' * wildcards match it anywhere in the text.
                            str_ValorBuscar = str_CampoBuscar & " like '*" & Replace(str_ValorBuscar, "'", "''") & "*'"

                        Case "DateTime"
                            If IsDate(str_ValorBuscar) = False Then
                                Return "Debe Ingresar una Fecha Valida"
                            End If
                            str_ValorBuscar = str_CampoBuscar & " = '" & str_ValorBuscar & "'"

                        Case Else
                            ' Any other type, such as Boolean, is compared with the value as text.
                            str_ValorBuscar = str_CampoBuscar & " = '" & Replace(str_ValorBuscar, "'", "''") & "'"

                    End Select
            End Select
            dvw.RowFilter = str_ValorBuscar

            'Bindiamos el dvw con el Datagrid
            dg_General.CurrentPageIndex = 0
            dg_General.DataSource = dvw
            dg_General.DataBind()
            Return ""
        Else
            Return "No hay Datos"
        End If
    End Function
End Class
