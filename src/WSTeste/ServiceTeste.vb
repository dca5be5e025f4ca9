' Client proxy for the SOAP binding ServiceTesteSoap, offering one operation, ManterPaciente. It
' is called either synchronously through Invoke or asynchronously through InvokeAsync, which ends
' in a completion event. The constructor reads the endpoint from application settings. The
' shadowed Url and UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly
' flag: default credentials are switched on automatically only for a localhost endpoint on port
' 1024 or higher, and switched back off when the URL moves away, unless the caller set them.
' Paciente and Resposta are the request and reply types, and ManterPacienteCompletedEventArgs
' carries the asynchronous result.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WSTeste
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceTesteSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class ServiceTeste
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused by later ones.
        ''' </summary>
        Private ManterPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials, or whenever the starting URL is not
        ''' local. While it is true, the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter below, while the flag still has
            ' its default value of False.
            Me.Url = Global.AlnoRa.My.MySettings.Default.InteropHPWS_WSTeste_ServiceTeste
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The setter turns credentials off only when they were set automatically: the old
                ' URL is local, the flag is False and the new URL is not local. Moving from
                ' localhost:8080 to a remote host therefore clears them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, even of False, pins the value so the Url setter stops
                ' changing it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event ManterPacienteCompleted As ManterPacienteCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ManterPaciente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ManterPaciente(ByVal objPaciente As Paciente) As Resposta
            ' Invoke returns the reply's output values, and element 0 is the operation's return
            ' value.
            Dim results() As Object = Me.Invoke("ManterPaciente", New Object() {objPaciente})
            Return CType(results(0),Resposta)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ManterPacienteAsync(ByVal objPaciente As Paciente)
            Me.ManterPacienteAsync(objPaciente, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ManterPacienteAsync(ByVal objPaciente As Paciente, ByVal userState As Object)
            If (Me.ManterPacienteOperationCompleted Is Nothing) Then
                Me.ManterPacienteOperationCompleted = AddressOf Me.OnManterPacienteOperationCompleted
            End If
            ' The userState passed here is reported back in the completion event and is also the
            ' key used by CancelAsync.
            Me.InvokeAsync("ManterPaciente", New Object() {objPaciente}, Me.ManterPacienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnManterPacienteOperationCompleted(ByVal arg As Object)
            ' ManterPacienteCompletedEvent is the event's backing delegate, so the event is raised
            ' only when a handler is attached.
            If (Not (Me.ManterPacienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ManterPacienteCompleted(Me, New ManterPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call started with the same userState, and its completion then
            ' reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL is never treated as local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, and the exception
            ' reaches the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Paciente
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Resposta
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub ManterPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ManterPacienteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ManterPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw output values, and Result reads element 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Resposta
            Get
                ' If the call failed or was cancelled, this throws instead of returning, so
                ' reading Result after an error raises an exception rather than returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Resposta)
            End Get
        End Property
    End Class
End Namespace
