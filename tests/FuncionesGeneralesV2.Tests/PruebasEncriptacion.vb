Imports FuncionesGenerales_V2
Imports Xunit

Public Class PruebasEncriptacion
    Inherits Cultura

    ''' <summary>
    ''' The text mixes &amp;, =, / and a space with the accented é, so both URL-special and
    ''' non-ASCII characters are covered.
    ''' </summary>
    Private Const sTexto As String = "id=15&usr=Ana Pérez/ok"

    <Fact>
    Public Sub EncriptadoParaURL()
        Dim u As New EncriptacionURLWEB
        ' Mode 1 encrypts and mode 2 decrypts; a round trip must give back the original, and empty
        ' input stays empty.
        Dim sEncriptado As String = u.EncriptarURL(sTexto, 1)
        Assert.DoesNotContain(sEncriptado, "&#<>/+%""")
        Assert.NotEqual(sTexto, sEncriptado)
        Assert.Equal(sTexto, u.EncriptarURL(sEncriptado, 2))
        Assert.Equal("", u.EncriptarURL("", 1))
    End Sub

    <Fact>
    Public Sub EncriptadoBasico()
        Dim e As New Encriptacion
        ' Each character code drops by 4: H (72) becomes D (68), o (111) becomes k (107), l (108)
        ' becomes h (104), and a (97) becomes ] (93).
        Assert.Equal("Dkh]", e.Encripta_Basico("Hola", 1))
        Assert.Equal("Hola", e.Encripta_Basico("Dkh]", 2))
    End Sub

    <Fact>
    Public Sub EncriptadoMedioEnTextoOEnDigitos()
        Dim e As New Encriptacion
        Dim sDigitos As String = e.Encripta_Medio(sTexto, 1, True)
        Assert.Matches("^\d+$", sDigitos)
        ' Digit mode uses three digits per character plus three more, so the 22-character text
        ' becomes 69 digits. Text mode adds a single character, giving 23.
        Assert.Equal(sTexto.Length * 3 + 3, sDigitos.Length)
        Assert.Equal(sTexto, e.Encripta_Medio(sDigitos, 2, True))
        Dim sCifrado As String = e.Encripta_Medio(sTexto, 1, False)
        Assert.Equal(sTexto.Length + 1, sCifrado.Length)
        Assert.Equal(sTexto, e.Encripta_Medio(sCifrado, 2, False))
    End Sub

    <Fact>
    Public Sub ValoresDeUnNumeroDeSerie()
        ' For "12345", the expected result keeps the characters in positions 1, 3 and 5.
        Assert.Equal("135", New Encriptacion().ExtraeValoresSerie("12345"))
    End Sub
End Class
