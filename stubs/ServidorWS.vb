' Stand-in for the two SOAP servers that AlnoRa talks to and that cannot be had here: the
' client's web service behind HPClientWS.strURL (http://localhost:57772/, any path) and
' ServiceTeste.asmx (http://localhost:4631/ServiceTeste.asmx). It listens on loopback only.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Public Module ServidorWS

    Private Const NamespaceCliente As String = "http://ws.cliente.example/"
    Private Const NamespaceTeste As String = "http://tempuri.org/"

    Sub Main()
        Iniciar()
        Console.WriteLine("ServidorWS: http://localhost:57772/ e http://localhost:4631/ServiceTeste.asmx")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub Iniciar()
        Dim ouvinte As New HttpListener()
        ouvinte.Prefixes.Add("http://localhost:57772/")
        ouvinte.Prefixes.Add("http://localhost:4631/ServiceTeste.asmx/")
        ouvinte.Start()
        Dim laco As New Threading.Thread(
            Sub()
                Do
                    Dim contexto As HttpListenerContext = ouvinte.GetContext()
                    Threading.ThreadPool.QueueUserWorkItem(Sub(estado) Atender(contexto))
                Loop
            End Sub)
        laco.IsBackground = True
        laco.Start()
    End Sub

    Private Sub Atender(contexto As HttpListenerContext)
        Dim corpo As String = New StreamReader(contexto.Request.InputStream, Encoding.UTF8).ReadToEnd()
        Dim acao As String = If(contexto.Request.Headers("SOAPAction"), "").Trim(""""c)
        Dim resposta As String
        contexto.Response.StatusCode = 500
        If contexto.Request.LocalEndPoint.Port = 4631 Then
            resposta = ServiceTeste(acao, corpo, contexto.Response)
        ElseIf acao.StartsWith(NamespaceCliente) Then
            Dim operacao As String = acao.Substring(NamespaceCliente.Length)
            resposta = String.Format("<{0}Response>{1}</{0}Response>", operacao, System.Security.SecurityElement.Escape(corpo))
            contexto.Response.StatusCode = 200
        Else
            resposta = "SOAPAction fora de " & NamespaceCliente & ": " & acao
        End If
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(resposta)
        contexto.Response.ContentType = "text/xml; charset=utf-8"
        contexto.Response.ContentLength64 = bytes.Length
        contexto.Response.OutputStream.Write(bytes, 0, bytes.Length)
        contexto.Response.Close()
    End Sub

    Private Function ServiceTeste(acao As String, corpo As String, saida As HttpListenerResponse) As String
        Dim conteudo As String
        If acao <> NamespaceTeste & "ManterPaciente" Then
            conteudo = Falha("Operação desconhecida: " & acao)
        Else
            Dim pedido As New XmlDocument()
            pedido.LoadXml(corpo)
            If pedido.GetElementsByTagName("objPaciente", NamespaceTeste).Count = 0 Then
                conteudo = Falha("objPaciente não informado.")
            Else
                conteudo = "<ManterPacienteResponse xmlns=""" & NamespaceTeste & """><ManterPacienteResult /></ManterPacienteResponse>"
                saida.StatusCode = 200
            End If
        End If
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            conteudo & "</soap:Body></soap:Envelope>"
    End Function

    Private Function Falha(motivo As String) As String
        Return "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & System.Security.SecurityElement.Escape(motivo) & "</faultstring><detail /></soap:Fault>"
    End Function

End Module
