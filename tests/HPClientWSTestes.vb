Imports System.IO
Imports System.Xml.Serialization
Imports AlnoRa.WSTeste
Imports Xunit

Public Class HPClientWSTestes

    <Theory>
    <InlineData("abc", "YWJj")>
    <InlineData("ação", "YcOnw6Nv")>
    Public Sub GetByteArrayDaOBase64DoUtf8(texto As String, esperado As String)
        ' GetByteArray should give the Base64 of the text's UTF-8 bytes. For example, "ação" is
        ' six bytes, because ç and ã take two each, so it encodes to eight characters.
        Assert.Equal(esperado, New HPClientWS().GetByteArray(texto))
    End Sub

    <Fact>
    Public Sub UrlEmBrancoDaFalha()
        Dim cliente As New HPClientWS With {.strURL = "  "}
        Dim resposta As String = cliente.SendMessage("<a/>", "ManterItemPedido")
        Assert.Equal("Método não encontrado ou URL não definida.", LerFalha(resposta).Erro)
    End Sub

    <Fact>
    Public Sub CredenciaisPadraoSoParaServicoLocal()
        Dim servico As New ServiceTeste()
        Assert.True(servico.UseDefaultCredentials)
        servico.Url = "http://remoto.example/ServiceTeste.asmx"
        Assert.False(servico.UseDefaultCredentials)

        Dim fixado As New ServiceTeste With {.UseDefaultCredentials = True}
        fixado.Url = "http://remoto.example/ServiceTeste.asmx"
        Assert.True(fixado.UseDefaultCredentials)
    End Sub

    ''' <summary>
    ''' ServidorTestes uses this too. XmlSerializer throws InvalidOperationException when the XML
    ''' does not match Falha.
    ''' </summary>
    Friend Shared Function LerFalha(xml As String) As Falha
        Return CType(New XmlSerializer(GetType(Falha)).Deserialize(New StringReader(xml)), Falha)
    End Function

End Class
