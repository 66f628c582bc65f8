' Client proxy for a single SOAP operation, fnEnviarXML, which sends six values and gets back a
' string. It can call blocking through Invoke, or in the background through InvokeAsync, with
' completion reported by the fnEnviarXMLCompleted event. The constructor takes the endpoint URL
' from application settings. A private flag records whether UseDefaultCredentials was chosen
' deliberately, so that moving from a localhost URL to a remote one turns default credentials off
' only when they were switched on automatically.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace PaxPruebas
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wcfRecepcionASMXSoap", [Namespace]:="https://test.paxfacturacion.com.mx:453")>  _
    Public Class wcfRecepcionASMX
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' This callback is created on the first async call and reused afterward, so all async
        ''' calls share one completion callback.
        ''' </summary>
        Private fnEnviarXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when a caller, or the non-local branch of the constructor, has decided the
        ''' credential setting; while it is true, the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.PrivaVia_PaxPruebas_wcfRecepcionASMX
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment runs the shadowed setter, which marks the choice as explicit, so
                ' the next line must reset the flag to false. Swapping the two lines would stop a
                ' later remote Url from clearing the credentials.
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
                ' Example: the base Url is localhost port 8080, the flag is false, and the new
                ' value names a remote host. All three tests pass, so default credentials are
                ' switched off before the new Url is stored.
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
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event fnEnviarXMLCompleted As fnEnviarXMLCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://test.paxfacturacion.com.mx:453/fnEnviarXML", RequestNamespace:="https://test.paxfacturacion.com.mx:453", ResponseNamespace:="https://test.paxfacturacion.com.mx:453", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function fnEnviarXML(ByVal psComprobante As String, ByVal psTipoDocumento As String, ByVal pnId_Estructura As Integer, ByVal sNombre As String, ByVal sContraseña As String, ByVal sVersion As String) As String
            ' Invoke sends the arguments as message parameters in this order and returns the reply
            ' parts; the string result is element 0.
            Dim results() As Object = Me.Invoke("fnEnviarXML", New Object() {psComprobante, psTipoDocumento, pnId_Estructura, sNombre, sContraseña, sVersion})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub fnEnviarXMLAsync(ByVal psComprobante As String, ByVal psTipoDocumento As String, ByVal pnId_Estructura As Integer, ByVal sNombre As String, ByVal sContraseña As String, ByVal sVersion As String)
            Me.fnEnviarXMLAsync(psComprobante, psTipoDocumento, pnId_Estructura, sNombre, sContraseña, sVersion, Nothing)
        End Sub
        
        Public Overloads Sub fnEnviarXMLAsync(ByVal psComprobante As String, ByVal psTipoDocumento As String, ByVal pnId_Estructura As Integer, ByVal sNombre As String, ByVal sContraseña As String, ByVal sVersion As String, ByVal userState As Object)
            If (Me.fnEnviarXMLOperationCompleted Is Nothing) Then
                Me.fnEnviarXMLOperationCompleted = AddressOf Me.OnfnEnviarXMLOperationCompleted
            End If
            Me.InvokeAsync("fnEnviarXML", New Object() {psComprobante, psTipoDocumento, pnId_Estructura, sNombre, sContraseña, sVersion}, Me.fnEnviarXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnfnEnviarXMLOperationCompleted(ByVal arg As Object)
            ' fnEnviarXMLCompletedEvent is the backing field VB creates for the event. It is
            ' Nothing when no handler is attached, and then the result is dropped.
            If (Not (Me.fnEnviarXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent fnEnviarXMLCompleted(Me, New fnEnviarXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: localhost port 8080 gives true, while localhost port 80, or port 8080 on
            ' any other host, gives false. The host comparison ignores case. A malformed URL
            ' throws UriFormatException in the line above.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class fnEnviarXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException if the call was cancelled, or a
                ' TargetInvocationException wrapping the stored error if it failed, before the
                ' result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
