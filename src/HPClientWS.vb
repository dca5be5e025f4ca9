' Posts a caller-built SOAP envelope over HTTP to strURL and returns the response body as a
' string, and the class is exposed to COM. SendMessage logs the call and delegates to ProcessaXML.
' ProcessaXML renames two operation names, builds the SOAPAction header from strNamespace plus the
' operation, and writes the UTF-8 bytes. strURL must be set before a call. Any failure inside
' ProcessaXML, including an empty URL, comes back as a serialized Falha document rather than an
' exception.
Option Strict On
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.IO
Imports System.Xml

<Microsoft.VisualBasic.ComClass("30f865b2-e14c-4057-a39e-fc1d2f2a1239", "6402be8a-662e-4bfb-a1d8-197dd537cea5", "339f2fd7-bcfb-4607-91e3-3df89f1a3ba5")> _
Public Class HPClientWS
''' <summary>
''' These three GUIDs repeat those in the ComClass attribute and must stay identical to it.
''' </summary>
Public Const ClassId As String = "30f865b2-e14c-4057-a39e-fc1d2f2a1239"
Public Const InterfaceId As String = "6402be8a-662e-4bfb-a1d8-197dd537cea5"
Public Const EventsId As String = "339f2fd7-bcfb-4607-91e3-3df89f1a3ba5"

Public strNamespace As String = "http://ws.cliente.example/"
Public strServerURL As String = "http://203.0.113.10:57772"
Public Property strURL() As String

''' <summary>
''' ProcessaXML already turns its own errors into Falha XML, so this catch only sees exceptions
''' raised outside that handler. It returns plain text, not XML.
''' </summary>
Public Function SendMessage(ByVal text As String, ByVal metodo As String) As String

    Try
        Debug.Print("[ClientWS.SendMessage] Entering")

        Debug.Print(String.Format("[ClientWS.SendMessage] URL: {0} {1} XML In: {2} ", strURL, vbCrLf, text))

        Return ProcessaXML(text, metodo)

    Catch ex As Exception
        Debug.Print(String.Format("[ClientWS.SendMessage] Erro na chamada ao WS: {0} ", ex.Message))
        Return "A chamada ao WS resultou em erro com a seguinte mensagem: " & ex.Message
    End Try

End Function

Public Function ProcessaXML(ByVal xml As String, ByVal metodo As String) As String
    Dim responseXml As String = ""

    Try
        ' A blank URL is rejected here, and the catch below turns it into Falha XML.
        If strURL.Trim = String.Empty Then Throw New Exception("Método não encontrado ou URL não definida.")

        Debug.Print(String.Format("[ClientWS.SendMessage] XML Out: {0} ", xml))

        Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(xml)

        ' Only the SOAPAction header is renamed; the body in byteArray keeps whatever operation
        ' element the caller wrote.
        If metodo = "ManterPrescricaoItemPedido" Then metodo = "ManterItemPedido"
        If metodo = "ConsultarQuestionamentoPedido" Then metodo = "ConsultarQuestionamentos"

        Dim webRequest As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(strURL), System.Net.HttpWebRequest)

        webRequest.Method = "POST"
        webRequest.Headers.Add("SOAPAction", strNamespace & metodo)
        webRequest.ContentType = "text/xml; charset=utf-8"
        ' The length is the byte count, which is larger than the character count for non-ASCII
        ' text: "ã" is one character but two UTF-8 bytes.
        webRequest.ContentLength = byteArray.Length

        'Get request stream
        Dim dataStream As Stream = webRequest.GetRequestStream()

        'Write Data
        dataStream.Write(byteArray, 0, byteArray.Length)
        ' Closing the stream completes the request body before GetResponse is called.
        dataStream.Close()

        ' HTTP error statuses make GetResponse throw a WebException, so the caller receives the
        ' exception message inside Falha rather than the server's fault body.
        Dim webResponse As System.Net.HttpWebResponse = DirectCast(webRequest.GetResponse(), System.Net.HttpWebResponse)

        Dim responseStream As Stream = webResponse.GetResponseStream()
        Dim reader As New StreamReader(responseStream)

        responseXml = reader.ReadToEnd()
        webResponse.Close()


        Debug.Print(String.Format("[ClientWS.SendMessage] XML In: {0} ", responseXml))


    Catch ex As Exception
        ' The failure reply is built by serializing Falha into memory, giving a root Falha element
        ' with an Erro child that holds the message.
        Dim xDoc As New XmlDocument
        Dim memStream As New MemoryStream
        Dim objFalha As New Falha
        objFalha.Erro = ex.Message
        Dim serializer As New Xml.Serialization.XmlSerializer(objFalha.GetType)
        serializer.Serialize(memStream, objFalha)
        ' The stream is rewound because Serialize leaves the position at the end, and Load would
        ' otherwise read nothing.
        memStream.Position = 0
        xDoc.Load(memStream)
        responseXml = xDoc.InnerXml

    End Try

    Return responseXml

End Function

''' <summary>
''' Despite its name, this returns Base64 text of the UTF-8 bytes: "abc" becomes "YWJj".
''' </summary>
Public Function GetByteArray(ByVal texto As String) As String
    Dim byteSource() As Byte
    Dim byteConverter As New System.Text.UTF8Encoding

    byteSource = byteConverter.GetBytes(texto)

    Return Convert.ToBase64String(byteSource)

End Function

End Class
