Imports System.Web.UI.WebControls

''' Clase que contiene todas las operaciones para manejar un DataSet
Public Class OperacionDataSet

    ''' Limpia el contenido de un dataset seleccionado
    ''' <param name="Ds_General">Data set</param>
    ''' <param name="int_NoTabla">Numero de tabla</param>
    Public Function LimpiarDataSet(ByVal Ds_General As DataSet, ByVal int_NoTabla As Integer) As DataSet

        If Ds_General IsNot Nothing Then
            If Ds_General.Tables.Count > 0 Then
                ' The Count check only covers a data set with no tables; int_NoTabla must
                ' still be a valid index.
                If Ds_General.Tables(int_NoTabla) IsNot Nothing Then
                    If Ds_General.Tables(int_NoTabla).Rows.Count > 0 Then
                        ' Rows.Clear removes the rows outright instead of marking them
                        ' deleted, so an adapter Update will not delete them from the
                        ' database.
                        Ds_General.Tables(int_NoTabla).Rows.Clear()
                    End If
                End If
            End If
        End If
        Return Ds_General
    End Function

    ''' Importa solo los datos que tengan un valor igual seleccionado en el data set indicado
    ''' <param name="Ds_General">Nombre del data set sobre el cual se trabajará</param>
    ''' <param name="str_NoTabla">Nombre o Número de tabla sobre la cual se van a obtener los
    ''' registros seleccionados</param>
    ''' <param name="str_Seleccionado">Registros sobre los cuales se obtendrá la información</param>
    ''' <param name="Str_NomCampo">Nombre del campo para el filtro</param>
    Public Function ImportarSeleccionadosDeDataSet(ByVal Ds_General As DataSet, ByVal str_NoTabla As String, ByVal str_Seleccionado As String, _
                                         ByVal Str_NomCampo As String) As DataSet
        Dim DtSeleccionados As New DataTable
        Dim DvFiltrado As DataView
        Dim DrFilaFiltro As DataRowView
        ' Object lets Tables.Item pick the index or the name lookup at run time.
        Dim MIObjNumero As Object
        Dim OValidaciones As New Validaciones

        Try
            ' Numeric text selects by position, so "1" means the second table, and a table
            ' named "1" cannot be reached by name.
            If IsNumeric(str_NoTabla) Then
                'Si es numerico convertirlo a int32
                MIObjNumero = CInt(str_NoTabla)
            Else
                MIObjNumero = str_NoTabla
            End If

            ' The filter is plain text concatenation, so a text value must arrive quoted, for
            ' example "Estado = 'A'", while a number can go bare, as in "Id = 5".
            If OValidaciones.ExisteInfoEnDATASET(Ds_General, MIObjNumero) Then

                'Obtener la tabla para aplicar filtro
                DvFiltrado = Ds_General.Tables.Item(MIObjNumero).DefaultView

                'Realizar el filtro
                DvFiltrado.RowFilter = Str_NomCampo & " = " & str_Seleccionado

                'Copiar la estructura de la tabla original
                DtSeleccionados = Ds_General.Tables.Item(MIObjNumero).Clone

                'Llenar con datos del Dv
                For Each DrFilaFiltro In DvFiltrado
                    ' The copy has to be made before the Clear below, because after the Clear
                    ' the original table has no rows left to read.
                    DtSeleccionados.ImportRow(DrFilaFiltro.Row)
                Next

                'Borrar totalmente la información de la tabla original
                Ds_General.Tables.Item(MIObjNumero).Rows.Clear()

                'Convertir el DataTable en DataView
                DvFiltrado = DtSeleccionados.DefaultView
                ' Every row in the copy already passed this filter, so the view holds the same
                ' rows.
                DvFiltrado.RowFilter = Str_NomCampo & " = " & str_Seleccionado
                'Importar todos los datos seleccionados de acuerdo al filtro
                'aplicado anteriormente
                For Each DrFilaFiltro In DvFiltrado
                    ' Rows go back into the same table object, so references the caller holds
                    ' stay valid. That table's DefaultView keeps its RowFilter after return.
                    Ds_General.Tables.Item(MIObjNumero).ImportRow(DrFilaFiltro.Row)
                Next

            End If

            ' If any step throws, the empty Catch lets the function end with Nothing, so
            ' callers must test for Nothing. A missing table returns the data set unchanged.
            Return Ds_General

        Catch ex As Exception

        End Try

    End Function

    ''' Funcion que permite eliminar los datos que se encuentren repetidos en un DataSet determinado
    ''' <param name="ds_General">Nombre del DataSet sobre la cual se trabajará</param>
    ''' <param name="str_Tabla">Nombre o Numero de la tabla sobre la cual se trabajara</param>
    ''' <param name="str_IdNomCampo">Nombre del Campo sobre el cual se desea filtrar y/o eliminar
    ''' la informacion duplicada</param>
    Public Function FiltradoNoRepetidosEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, _
    ByVal str_IdNomCampo As String) As DataSet

        Dim ds_ValoresSinRepetidos As New DataSet
        Dim MiValorAnterior, MiValorActual As String
        Dim dt_TablaGeneral As DataTable
        Dim dv_VistaOrdenada As DataView
        Dim dr_FilaFiltro As DataRowView
        Dim objNumero As Object

        If IsNumeric(str_Tabla) Then
            objNumero = CInt(str_Tabla)
        Else
            objNumero = str_Tabla
        End If

        ' ds_General must not be Nothing and the table must exist, because this lookup runs
        ' before the check below. Clone copies only the schema.
        dt_TablaGeneral = ds_General.Tables.Item(objNumero).Clone
        dv_VistaOrdenada = ds_General.Tables.Item(objNumero).DefaultView

        If ds_General IsNot Nothing Then
            If ds_General.Tables.Item(objNumero).Rows.Count > 0 Then
                ' Sorting puts equal values next to each other, so comparing each row with the
                ' previous one is enough. The first row of each group is kept. For example,
                ' 3,1,3,2 becomes 1,2,3,3 and keeps rows 1, 2 and 3. The Sort stays set on the
                ' source table's DefaultView.
                dv_VistaOrdenada.Sort = str_IdNomCampo
                For Each dr_FilaFiltro In dv_VistaOrdenada
                    ' The value is compared as text. A NULL field gives "", so the NULL rows,
                    ' sorted first, are kept as one group.
                    MiValorActual = dr_FilaFiltro.Item(str_IdNomCampo).ToString
                    If MiValorAnterior Is Nothing OrElse MiValorAnterior <> MiValorActual Then
                        MiValorAnterior = MiValorActual
                        dt_TablaGeneral.ImportRow(dr_FilaFiltro.Row)
                    End If
                Next
            End If
        End If
        ' The clone belongs to no data set, so it can be added here. The result is a new data
        ' set holding only this table.
        ds_ValoresSinRepetidos.Tables.Add(dt_TablaGeneral)
        Return ds_ValoresSinRepetidos
    End Function

    ''' Permite realizar el ordenamiento de un grid, usando un Dataview desordenado
    ''' <param name="ds_General">Nombre del dataset sobre la cual se trabajará</param>
    ''' <param name="str_Tabla">Nombre o número de la tabla sobre la cual se desea trabajar para ordenar la información</param>
    ''' <param name="dg_General">Nombre del dataGrid que se va a llenar</param>
    Public Function OrdenarEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal dg_General As DataGrid) As DataView
        Dim dv_OrdenadaCambiada As DataView
        Dim MIOrdenActual As String
        Dim objNumero As Object

        If IsNumeric(str_Tabla) Then
            objNumero = CInt(str_Tabla)
        Else
            objNumero = str_Tabla
        End If

        dv_OrdenadaCambiada = ds_General.Tables.Item(objNumero).DefaultView
        dg_General.DataSource = dv_OrdenadaCambiada

        ' The sort expression comes from the grid's "SortExpr" attribute, for example "Nombre
        ' DESC". If it is missing or empty, the view keeps whatever Sort it already had.
        MIOrdenActual = dg_General.Attributes.Item("SortExpr")
        If MIOrdenActual IsNot Nothing AndAlso MIOrdenActual <> "" Then
            ' DefaultView returns the same instance every time, so this sorts the view already
            ' assigned to the grid.
            dv_OrdenadaCambiada = ds_General.Tables.Item(objNumero).DefaultView
            dv_OrdenadaCambiada.Sort = MIOrdenActual
            Return dv_OrdenadaCambiada
        Else
            Return dv_OrdenadaCambiada
        End If
    End Function

    ''' Funcion que se encarga de ordenar las columnas en forma ascendente o descendente
    ''' sobre un dataset que contiene información
    ''' <param name="MyDataSet">Dataset</param>
    ''' <param name="str_Tabla">Nombre o número de tabla sobre la cual se va a ordenar la información</param>
    ''' <param name="CampoAOrdenar">Nombre o número del campo que se va a ordenar</param>
    ''' <param name="OrdenarAscendente">Si es TRUE se ordena en forma ascendente, en caso contrario se ordena en forma descendente</param>
    Public Function OrdenaColumnaEnDataSet(ByVal MyDataSet As DataSet, ByVal str_Tabla As String, _
        ByVal CampoAOrdenar As String, ByVal OrdenarAscendente As Boolean) As DataView

        Dim MiOrdenActual As String
        Dim dv_OrdenadaCambiada As DataView, Orden As String
        Dim objNumero As Object

        'ASC o DESC
        If OrdenarAscendente Then
            ' The direction is appended after the column name, giving for example "Precio
            ' DESC".
            Orden = "ASC"
        Else
            Orden = "DESC"
        End If

        If IsNumeric(str_Tabla) Then
            objNumero = CInt(str_Tabla)
        Else
            objNumero = str_Tabla
        End If

        dv_OrdenadaCambiada = MyDataSet.Tables.Item(objNumero).DefaultView
        'Obtener la columna a ordenar
        MiOrdenActual = CampoAOrdenar

        'Ordenar en la dirección indicada
        If MiOrdenActual <> "" Then dv_OrdenadaCambiada.Sort = MiOrdenActual & " " & Orden

        If MiOrdenActual IsNot Nothing AndAlso MiOrdenActual <> "" Then
            ' This is the same DefaultView instance, so the Sort set here replaces the one set
            ' above with the same value.
            dv_OrdenadaCambiada = MyDataSet.Tables.Item(objNumero).DefaultView
            'Volver a ordenar en base a la columna indicada
            dv_OrdenadaCambiada.Sort = MiOrdenActual & " " & Orden
            Return dv_OrdenadaCambiada
        Else
            Return dv_OrdenadaCambiada
        End If

    End Function

    ''' Elimina información de la tabla seleccionada de DataSet
    ''' <param name="ds_General">Nombre del dataset</param>
    ''' <param name="str_Tabla">Nombre o numero de tabla</param>
    ''' <param name="Campo_En_DataSet">Campo sobre el cual se desea eliminar el valor</param>
    ''' <param name="Informacion_Busqueda">Valor con el cual se hará la comparación, si coincide en el DataSet se eliminará este registro</param>
    Public Function EliminarElementoEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal Campo_En_DataSet As String, ByVal Informacion_Busqueda As String) As DataSet
        Dim count As Integer, objNumero As Object

        If IsNumeric(str_Tabla) Then
            objNumero = CInt(str_Tabla)
        Else
            objNumero = str_Tabla
        End If

        ' The upper bound is computed once. Exit For is therefore needed, because after a
        ' Remove the later indexes shift and the last one would run past the end.
        For count = 0 To ds_General.Tables.Item(objNumero).Rows.Count - 1
            ' A NULL value is no match; comparing it would throw.
            If Not ds_General.Tables.Item(objNumero).Rows(count).IsNull(Campo_En_DataSet) AndAlso ds_General.Tables.Item(objNumero).Rows(count).Item(Campo_En_DataSet) = Informacion_Busqueda Then
                ' Only the first matching row is removed. Remove drops it outright, so an
                ' adapter Update will not delete it from the database.
                ds_General.Tables(objNumero).Rows.Remove(ds_General.Tables(objNumero).Rows(count))
                Exit For
            End If
        Next
        Return ds_General
    End Function

End Class
