Imports System.Web.UI.WebControls


''' <summary>
''' Fills ASP.NET DropDownList controls with search columns or with parts of a date or time. Every
''' method clears the list first, so a second call replaces the items instead of adding to them. The
''' methods that return a list hand back the same control they were given.
''' </summary>
Public Class CargarDDL

    Public Sub LlenarDDLParaBuscar(ByVal ddl_General As DropDownList, ByVal Dg_General As System.Web.UI.WebControls.DataGrid)
        Dim iCC As Integer
        Dim sTextoTodos As String = "--Todos--"
        ddl_General.Items.Clear()
        ddl_General.Items.Add(New ListItem(sTextoTodos, sTextoTodos))
        For iCC = 0 To Dg_General.Columns.Count - 1
            If Dg_General.Columns(iCC).Visible Then
                If Dg_General.Columns(iCC).HeaderText <> "" Then
                    ' A column is offered only when it is visible and has both header text and a
                    ' sort expression. The header becomes the item text and the sort expression
                    ' becomes the value, so the selected value names the field directly.
                    If Dg_General.Columns(iCC).SortExpression <> "" Then
                        ddl_General.Items.Add(New ListItem(Dg_General.Columns(iCC).HeaderText, Dg_General.Columns(iCC).SortExpression))
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Adds 60 items, 01 through 60, with identical text and value. When bMostrarTitulo is set,
    ''' both text and value carry the suffix, for example "05 Minutos".
    ''' </summary>
    Public Function LlenarDDL_Minuto(ByVal ElementoLLenar As DropDownList, ByVal sIngresarMensaje As Boolean, ByVal bMostrarTitulo As Boolean, ByVal sTexto As String) As DropDownList

        Dim iContador As Integer = 1
        Dim sMinutoDestino As String

        ElementoLLenar.Items.Clear()

        While iContador <= 60

            If bMostrarTitulo Then
                sMinutoDestino = FormateaConceroInicial(iContador.ToString) & " Minutos"
            Else
                sMinutoDestino = FormateaConceroInicial(iContador.ToString)
            End If

            ElementoLLenar.Items.Add(New ListItem(sMinutoDestino, sMinutoDestino))

            iContador = iContador + 1
        End While

        ' The optional message item goes at the end of the list, not the top. Its value "0" cannot
        ' match any minute value, since those always start with two digits.
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        Return ElementoLLenar

    End Function


    ''' <summary>
    ''' Text follows 12- or 24-hour style, but values are always in 24-hour form. For iCont = 14 in
    ''' 12-hour mode with titles and half hours, the items are "02:00 PM"/"1400" and "02:30
    ''' PM"/"1430".
    ''' </summary>
    Public Function LlenarDDL_Horas(ByVal ElementoLLenar As DropDownList, ByVal bHoraMilitar As Boolean, ByVal bMostra30Minutos As Boolean, ByVal bMostrarTitulo As Boolean, ByVal sIngresarMensaje As Boolean, ByVal sTexto As String) As DropDownList

        ' 24-hour mode starts at hour 00 and 12-hour mode at 01, so hour zero never appears in
        ' 12-hour lists.
        Dim iCont As Integer = If(bHoraMilitar, 0, 1)
        Dim sHoraTexto As String
        Dim sHoraValor As String
        Dim sMostrarMinuto As String
        Dim sTituloHora As String

        ElementoLLenar.Items.Clear()

        While iCont <= 23

            If bMostra30Minutos = True Then
                sMostrarMinuto = ":00"
            Else
                sMostrarMinuto = ""
            End If

            If bHoraMilitar Then

                If bMostrarTitulo Then
                    sTituloHora = " Horas"
                Else
                    sTituloHora = ""
                End If

                sHoraTexto = FormateaConceroInicial(iCont.ToString)

            Else
                ' With titles on, hours 13 to 23 are shown as 01 to 11 with " PM". Without titles
                ' they get the "X" marker and are skipped, which leaves only 01 to 12.
                If iCont > 12 Then
                    If bMostrarTitulo Then
                        sTituloHora = " PM"
                        sHoraTexto = FormateaConceroInicial(iCont - 12)
                    Else
                        sTituloHora = ""
                        sHoraTexto = "X"
                    End If
                Else
                    If bMostrarTitulo Then
                        ' Hour 12 is labelled PM, and hours 1 to 11 are labelled AM.
                        sTituloHora = If(iCont = 12, " PM", " AM")
                    Else
                        sTituloHora = ""
                    End If
                    sHoraTexto = FormateaConceroInicial(iCont.ToString)
                End If
            End If

            If bMostra30Minutos = True Then
                ' With half hours the value is the hour plus minutes, for example "0900". Without
                ' them it is the bare two-digit hour, for example "09".
                sHoraValor = FormateaConceroInicial(iCont.ToString) & "00"
            Else
                sHoraValor = FormateaConceroInicial(iCont.ToString)
            End If

            If sHoraTexto <> "X" Then
                ElementoLLenar.Items.Add(New ListItem(sHoraTexto & sMostrarMinuto & sTituloHora, sHoraValor))
            End If

            ' The ":30" entry repeats the text rules of the full-hour entry above, so any label
            ' change must be made in both blocks.
            If bMostra30Minutos = True Then
                sMostrarMinuto = ":30"
            Else
                sMostrarMinuto = ""
            End If

            If bMostra30Minutos = True Then

                If bHoraMilitar Then

                    If bMostrarTitulo Then
                        sTituloHora = " Horas"
                    Else
                        sTituloHora = ""
                    End If

                    sHoraTexto = FormateaConceroInicial(iCont.ToString)

                Else
                    If iCont > 12 Then
                        If bMostrarTitulo Then
                            sTituloHora = " PM"
                            sHoraTexto = FormateaConceroInicial(iCont - 12)
                        Else
                            sTituloHora = ""
                            sHoraTexto = "X"
                        End If
                    Else
                        If bMostrarTitulo Then
                            sTituloHora = If(iCont = 12, " PM", " AM")
                        Else
                            sTituloHora = ""
                        End If
                        sHoraTexto = FormateaConceroInicial(iCont.ToString)
                    End If
                End If

                ' Half-hour value, for example hour 9 gives "0930".
                sHoraValor = FormateaConceroInicial(iCont.ToString) & "30"

                If sHoraTexto <> "X" Then
                    ElementoLLenar.Items.Add(New ListItem(sHoraTexto & sMostrarMinuto & sTituloHora, sHoraValor))
                End If
            End If

            iCont = iCont + 1

        End While

        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        Return ElementoLLenar

    End Function


    ''' <summary>
    ''' Adds days 01 to 31 with identical text and value, whatever the month.
    ''' </summary>
    Public Function LlenarDDL_Dia(ByVal ElementoLLenar As DropDownList, ByVal sIngresarMensaje As Boolean, ByVal sTexto As String) As DropDownList

        Dim iContador As Integer = 1
        Dim sDiaTexto As String

        ElementoLLenar.Items.Clear()

        While iContador <= 31
            sDiaTexto = FormateaConceroInicial(iContador.ToString)

            ElementoLLenar.Items.Add(New ListItem(sDiaTexto, sDiaTexto))
            iContador = iContador + 1
        End While

        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        Return ElementoLLenar

    End Function

    Public Function LlenarDDL_Mes(ByVal ElementoLLenar As DropDownList, ByVal iTipoFormatoMes As Integer, ByVal sIngresarMensaje As Boolean, ByVal sTexto As String) As DropDownList

        Dim iContador As Integer = 1
        Dim sTextoMes As String
        Dim sValorMes As String

        ElementoLLenar.Items.Clear()

        While iContador <= 12
            ' The text depends on iTipoFormatoMes, while the value is always the two-digit month
            ' "01" to "12".
            sTextoMes = ExtraeDescripcionMes(iContador, iTipoFormatoMes)
            sValorMes = FormateaConceroInicial(iContador.ToString)
            ElementoLLenar.Items.Add(New ListItem(sTextoMes, sValorMes))
            iContador = iContador + 1
        End While

        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        Return ElementoLLenar

    End Function

    ''' <summary>
    ''' Maps a month number to its Spanish name, then formats it by iTipo: 1 gives "03", 2 gives
    ''' "Mar", 3 gives "MAR", 4 gives "Marzo" and 5 gives "MARZO". Any other type leaves the result
    ''' unassigned, so Nothing is returned.
    ''' </summary>
    Private Function ExtraeDescripcionMes(ByVal iMes As Integer, ByVal iTipo As Integer) As String
        Dim sMesTipoLetras As String
        Dim sMesFinal As String

        Select Case iMes
            Case 1
                sMesTipoLetras = "Enero"
            Case 2
                sMesTipoLetras = "Febrero"
            Case 3
                sMesTipoLetras = "Marzo"
            Case 4
                sMesTipoLetras = "Abril"
            Case 5
                sMesTipoLetras = "Mayo"
            Case 6
                sMesTipoLetras = "Junio"
            Case 7
                sMesTipoLetras = "Julio"
            Case 8
                sMesTipoLetras = "Agosto"
            Case 9
                sMesTipoLetras = "Septiembre"
            Case 10
                sMesTipoLetras = "Octubre"
            Case 11
                sMesTipoLetras = "Noviembre"
            Case 12
                sMesTipoLetras = "Diciembre"
        End Select

        Select Case iTipo
            Case 1
                sMesFinal = FormateaConceroInicial(iMes.ToString)
            Case 2
                sMesFinal = Mid(sMesTipoLetras, 1, 3)
            Case 3
                sMesFinal = Mid(sMesTipoLetras, 1, 3).ToUpper
            Case 4
                sMesFinal = sMesTipoLetras
            Case 5
                sMesFinal = sMesTipoLetras.ToUpper
        End Select

        Return sMesFinal

    End Function

    ''' <summary>
    ''' Lists years from iAnioInicial up to the current year plus iNumeroAniosPartiendoDelActual,
    ''' both ends included. For example, a start three years back with an offset of 2 yields six
    ''' items.
    ''' </summary>
    Public Function LlenarDDL_Anio(ByVal ElementoLLenar As DropDownList, ByVal iAnioInicial As Integer, ByVal iNumeroAniosPartiendoDelActual As Integer, ByVal sIngresarMensaje As Boolean, ByVal sTexto As String) As DropDownList

        ' The current year is obtained by formatting the clock as four digits and parsing that
        ' text back to a number.
        Dim iAnioActual As Integer = CInt(Val(DateTime.Now.ToString("yyyy")))
        Dim iAnioTemporal As Integer = iAnioActual + iNumeroAniosPartiendoDelActual

        ElementoLLenar.Items.Clear()

        ' A start after the current year yields a single explanatory item with value "0", and the
        ' optional message item is not added.
        If iAnioInicial > iAnioActual Then
            ElementoLLenar.Items.Add(New ListItem("Año Inicial supera la Fecha actual", "0"))
            Return ElementoLLenar
        End If

        While iAnioInicial <= iAnioTemporal
            ElementoLLenar.Items.Add(New ListItem(iAnioInicial.ToString, iAnioInicial.ToString))
            iAnioInicial = iAnioInicial + 1
        End While

        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        Return ElementoLLenar

    End Function

    ''' <summary>
    ''' Pads only single-character input, so "7" becomes "07" while "12" and "00" pass through
    ''' unchanged.
    ''' </summary>
    Private Function FormateaConceroInicial(ByVal sDato As String) As String
        If sDato.Length = 1 Then Return "0" & sDato
        Return sDato
    End Function

End Class
