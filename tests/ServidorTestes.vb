Imports System.Threading.Tasks
Imports System.Web.Services.Protocols
Imports AlnoRa.WSTeste
Imports Xunit

' Calls that reach the stand-in in stubs/, started once in-process for these tests.
Public Class ServidorTestes

    ''' <summary>
    ''' A static constructor runs once per test class, so the listener and its prefixes are claimed
    ''' a single time in this process.
    ''' </summary>
    Shared Sub New()
        ServidorWS.Iniciar()
    End Sub

    <Theory>
    <InlineData("ConsultarPedido", "ConsultarPedido")>
    <InlineData("ManterPrescricaoItemPedido", "ManterItemPedido")>
    <InlineData("ConsultarQuestionamentoPedido", "ConsultarQuestionamentos")>
    Public Sub SendMessageDevolveARespostaDoServico(metodo As String, operacao As String)
        Dim cliente As New HPClientWS With {.strURL = "http://localhost:57772/ws"}
        Dim resposta As String = cliente.SendMessage("<pedido>Prescrição & ação</pedido>", metodo)
        ' The body comes back XML-escaped, so & becomes &amp; and < becomes &lt;.
        Assert.Equal("<" & operacao & "Response>&lt;pedido&gt;Prescrição &amp; ação&lt;/pedido&gt;</" & operacao & "Response>", resposta)
    End Sub

    <Fact>
    Public Sub ErroHttpVoltaComoFalha()
        Dim cliente As New HPClientWS With {.strURL = "http://localhost:57772/ws", .strNamespace = "http://outro.example/"}
        Assert.Contains("500", HPClientWSTestes.LerFalha(cliente.SendMessage("<a/>", "ManterItemPedido")).Erro)
    End Sub

    <Fact>
    Public Sub ManterPacienteDevolveRespostaOuFalhaSoap()
        Dim servico As New ServiceTeste()
        Assert.NotNull(servico.ManterPaciente(New Paciente()))
        Dim falha As SoapException = Assert.Throws(Of SoapException)(Function() servico.ManterPaciente(Nothing))
        Assert.Contains("objPaciente", falha.Message)
    End Sub

    <Fact>
    Public Async Function ManterPacienteAsyncAvisaAoTerminar() As Task
        Dim servico As New ServiceTeste()
        Dim termino As New TaskCompletionSource(Of ManterPacienteCompletedEventArgs)()
        AddHandler servico.ManterPacienteCompleted, Sub(origem, e) termino.SetResult(e)
        Dim estado As New Object()
        servico.ManterPacienteAsync(New Paciente(), estado)
        Assert.Same(termino.Task, Await Task.WhenAny(termino.Task, Task.Delay(10000)))
        Assert.NotNull(termino.Task.Result.Result)
        ' UserState must be the same object that was given to ManterPacienteAsync.
        Assert.Same(estado, termino.Task.Result.UserState)
    End Function

End Class
