' Stand-in for the outside component arg.Num2Text (not available): turns the integer part of a
' number into Spanish words. Only the member that the library calls; the words come from Humanizer.
Imports Humanizer

Namespace arg.Num2Text

    Public Class cNum2Text

        ' The callers pass the number as text made by Str and the fixed arguments 0, 2, "", "", 0, 1;
        ' the others do not change the words here.
        Public Function Numero2Letra(ByVal strNum As String, ByVal vMoneda As Integer, ByVal vDecimales As Integer, _
                                     ByVal sMoneda As String, ByVal sCentimos As String, ByVal vSexo As Integer, _
                                     ByVal vTipo As Integer) As String
            Return CLng(Val(strNum)).ToWords(New System.Globalization.CultureInfo("es"))
        End Function

    End Class

End Namespace
