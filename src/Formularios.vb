''' <summary>
''' Enables or disables TextBox, DropDownList and CheckBox controls on a page by scanning the
''' children of its second top-level control and, for Panels, one level deeper. Matching uses the
''' exact runtime type name, so subclasses of these controls are left unchanged.
''' </summary>
Public Class Formularios

    Public Sub ActivarDesactivarObjetosEnPagina(ByVal p_Pagina As System.Web.UI.Page, ByVal bl_Activar As Boolean)
        Dim str_TipoObjeto As String
        Dim objControles As System.Web.UI.WebControls.WebControl
        ' The page must have at least two top-level controls, because index 1 is read directly.
        For cntx As Integer = 0 To p_Pagina.Controls(1).Controls.Count - 1
            str_TipoObjeto = p_Pagina.Controls(1).Controls(cntx).GetType.Name
            Select Case str_TipoObjeto
                Case "TextBox", "DropDownList", "CheckBox"
                    objControles = p_Pagina.Controls(1).Controls(cntx)
                    objControles.Enabled = bl_Activar
                Case "Panel"
                    ' Only a Panel's direct children are visited, so a Panel nested inside another
                    ' Panel is not searched.
                    For cntxpnl As Integer = 0 To p_Pagina.Controls(1).Controls(cntx).Controls.Count - 1
                        str_TipoObjeto = p_Pagina.Controls(1).Controls(cntx).Controls(cntxpnl).GetType.Name
                        Select Case str_TipoObjeto
                            Case "TextBox", "DropDownList", "CheckBox"
                                objControles = p_Pagina.Controls(1).Controls(cntx).Controls(cntxpnl)
                                objControles.Enabled = bl_Activar
                        End Select
                    Next
            End Select
        Next
    End Sub
End Class
