Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.invoiceone
    
    ''' <summary>
    ''' SOAP client proxy for the TimbreCFDISoap binding. Every operation comes as a blocking
    ''' method, a pair of Async overloads, and a private completion callback that raises the
    ''' matching Completed event. Instance members are not synchronized, so one instance should not
    ''' be shared across threads without outside locking.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="TimbreCFDISoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class TimbreCFDI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' This header is sent only on operations whose SoapHeaderAttribute names
        ''' SoapHeaderAplicativoGratuitoValue. Those are ObtenerCFDI, ObtenerTFD, ObtenerCFDIPrueba,
        ''' ObtenerTFDPrueba, cancelaCFDI and cancelaCFDIPruebas. Every other operation ignores it.
        ''' Renaming the property breaks those attributes, because they find it by name.
        ''' </summary>
        Private soapHeaderAplicativoGratuitoValueField As SoapHeaderAplicativoGratuito
        
        Private ObtenerCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObtenerTFDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObtenerCFDIPruebaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObtenerTFDPruebaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelaCFDI_PEMOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelaCFDIPruebasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private obtieneNumeroCertificadoPACOperationCompleted As System.Threading.SendOrPostCallback
        
        Private obtieneFechaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private recuperaComprobanteXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private obtenerCFDIconReferenciaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private obtenerInfoIntegradorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelaSATOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelaSATPruebasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is False only while the constructor's automatic choice for a local address is in
        ''' force. Any assignment through UseDefaultCredentials, True or False, sets it for good,
        ''' and from then on the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor must run first, because the Url setter called next reads
            ' MyBase.Url to decide whether to touch credentials. Unless the base starts with a
            ' localhost address on port 1024 or higher, the setter's credential branch is skipped
            ' on this first assignment and the value is stored unchanged.
            MyBase.New
            ' The address comes from application settings and goes through the Shadows Url setter,
            ' so the local-address rule applies from the start. A settings value that is not an
            ' absolute URI makes construction throw.
            Me.Url = My.MySettings.Default.PrivaVia_mx_invoiceone_TimbreCFDI
            ' For a local development service the process's Windows credentials are used. The flag
            ' stays False so that a later move to a remote address can still drop them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the Shadows UseDefaultCredentials setter, which
                ' always sets useDefaultCredentialsSetExplicitly to True. That is why the flag is
                ' forced back on the next line.
                Me.UseDefaultCredentials = true
                ' The order of these two lines matters. If they were swapped, the setter call
                ' above would leave the flag True, and a later move to a remote Url would keep
                ' sending the process's Windows credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote address the credentials are left at the base default. The flag is
                ' set so that later Url changes never alter them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' SoapHeaderAttribute finds this property through reflection and reads it for each call
        ''' that names it. Assigning a different header object between calls changes what later
        ''' calls send, and one proxy instance holds only one header for all six of those
        ''' operations.
        ''' </summary>
        Public Property SoapHeaderAplicativoGratuitoValue() As SoapHeaderAplicativoGratuito
            Get
                Return Me.soapHeaderAplicativoGratuitoValueField
            End Get
            Set
                ' Only the reference is stored. Changing members of the header object after
                ' assignment still affects every later header-bearing call made through this
                ' proxy.
                Me.soapHeaderAplicativoGratuitoValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows hides the base Url so that assignments made through this type apply the
        ''' local-to-remote credential rule. An assignment through a base-typed reference skips that
        ''' rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading goes straight to the base, so an address set through a base-typed
                ' reference is still reported here, even though that assignment skipped the
                ' credential rule.
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly rather than through the Shadows
                    ' setter, so the flag stays False. Nothing turns credentials back on, so
                    ' moving back to a local address afterwards does not restore them.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check has to see the
                ' old address through MyBase.Url. Storing first would compare the new value with
                ' itself.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows is used so that explicit assignments through this type are recorded in
        ''' useDefaultCredentialsSetExplicitly.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This returns the base value, so a change made by the Url setter, which writes
                ' MyBase directly, is visible here.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base is set before the flag. Both writes run on every assignment, even when
                ' the value does not change.
                MyBase.UseDefaultCredentials = value
                ' Setting this even to False marks it explicit, so a later Url change keeps the
                ' caller's choice instead of resetting it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event ObtenerCFDICompleted As ObtenerCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event ObtenerTFDCompleted As ObtenerTFDCompletedEventHandler
        
        '''<remarks/>
        Public Event ObtenerCFDIPruebaCompleted As ObtenerCFDIPruebaCompletedEventHandler
        
        '''<remarks/>
        Public Event ObtenerTFDPruebaCompleted As ObtenerTFDPruebaCompletedEventHandler
        
        '''<remarks/>
        Public Event cancelaCFDICompleted As cancelaCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event cancelaCFDI_PEMCompleted As cancelaCFDI_PEMCompletedEventHandler
        
        '''<remarks/>
        Public Event cancelaCFDIPruebasCompleted As cancelaCFDIPruebasCompletedEventHandler
        
        '''<remarks/>
        Public Event obtieneNumeroCertificadoPACCompleted As obtieneNumeroCertificadoPACCompletedEventHandler
        
        '''<remarks/>
        Public Event obtieneFechaCompleted As obtieneFechaCompletedEventHandler
        
        '''<remarks/>
        Public Event recuperaComprobanteXMLCompleted As recuperaComprobanteXMLCompletedEventHandler
        
        '''<remarks/>
        Public Event obtenerCFDIconReferenciaCompleted As obtenerCFDIconReferenciaCompletedEventHandler
        
        '''<remarks/>
        Public Event obtenerInfoIntegradorCompleted As obtenerInfoIntegradorCompletedEventHandler
        
        '''<remarks/>
        Public Event cancelaSATCompleted As cancelaSATCompletedEventHandler
        
        '''<remarks/>
        Public Event cancelaSATPruebasCompleted As cancelaSATPruebasCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SoapHeaderAplicativoGratuitoValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenerCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenerCFDI(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String) As IOAcuseTimbradoCfdi
            ' Invoke finds the SOAP metadata by the method name passed here, so the string must
            ' match this method's own name. The array must list the arguments in signature order.
            ' results(0) holds the return value, and a SOAP fault is thrown as an exception rather
            ' than returned.
            Dim results() As Object = Me.Invoke("ObtenerCFDI", New Object() {nombreUsuario, contrasena, xmlComprobante})
            ' With Option Strict Off, CType converts the boxed result at run time. A Nothing entry
            ' comes back as Nothing, and an object of another type throws InvalidCastException
            ' here instead of at the caller.
            Return CType(results(0),IOAcuseTimbradoCfdi)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenerCFDIAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String)
            ' This overload passes Nothing as userState. A handler therefore sees UserState as
            ' Nothing for such calls and cannot tell several of them apart.
            Me.ObtenerCFDIAsync(nombreUsuario, contrasena, xmlComprobante, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenerCFDIAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal userState As Object)
            ' The callback delegate is created on first use and reused for every later call of
            ' this operation.
            If (Me.ObtenerCFDIOperationCompleted Is Nothing) Then
                Me.ObtenerCFDIOperationCompleted = AddressOf Me.OnObtenerCFDIOperationCompleted
            End If
            ' The completion callback runs on the synchronization context captured when this call
            ' starts. When started from a form's UI thread, the Completed event is raised on that
            ' thread. Pass a distinct userState to tell concurrent calls apart in the handler and
            ' to cancel one through CancelAsync.
            Me.InvokeAsync("ObtenerCFDI", New Object() {nombreUsuario, contrasena, xmlComprobante}, Me.ObtenerCFDIOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs once per finished ObtenerCFDIAsync call. It receives the single argument that
        ''' InvokeAsync hands to the SendOrPostCallback.
        ''' </summary>
        Private Sub OnObtenerCFDIOperationCompleted(ByVal arg As Object)
            ' With no handler attached the result is discarded, including any error, so a failure
            ' goes unnoticed. The argument is always the InvokeCompletedEventArgs produced by
            ' InvokeAsync, and Results, Error, Cancelled and UserState are passed through
            ' unchanged.
            If (Not (Me.ObtenerCFDICompletedEvent) Is Nothing) Then
                ' The cast is needed because SendOrPostCallback delivers its argument typed as
                ' Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RaiseEvent calls the attached handlers one after another on the callback's
                ' thread. An exception thrown by a handler leaves this method uncaught, so later
                ' handlers for that completion do not run.
                RaiseEvent ObtenerCFDICompleted(Me, New ObtenerCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SoapHeaderAplicativoGratuitoValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenerTFD", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenerTFD(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String) As IOAcuseTimbradoCfdi
            ' The name string selects this method's SoapDocumentMethodAttribute and
            ' SoapHeaderAttribute through reflection, so the ObtenerTFD action is used and the
            ' shared header is sent. The arguments match ObtenerCFDI in count and order.
            Dim results() As Object = Me.Invoke("ObtenerTFD", New Object() {nombreUsuario, contrasena, xmlComprobante})
            ' The cast and its Nothing and wrong-type behaviour are the same as in ObtenerCFDI.
            ' Both operations return the same acknowledgement type.
            Return CType(results(0),IOAcuseTimbradoCfdi)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenerTFDAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String)
            ' This delegates with a Nothing userState, so the ObtenerTFDCompleted handler cannot
            ' tell concurrent calls made through this overload apart.
            Me.ObtenerTFDAsync(nombreUsuario, contrasena, xmlComprobante, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenerTFDAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal userState As Object)
            ' The first call builds the delegate, and every later call reuses the one kept in
            ' ObtenerTFDOperationCompleted.
            If (Me.ObtenerTFDOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance, so completions always report Me as the event
                ' sender.
                Me.ObtenerTFDOperationCompleted = AddressOf Me.OnObtenerTFDOperationCompleted
            End If
            ' InvokeAsync finds its metadata by looking up the synchronous method named here. The
            ' header and SOAP action therefore come from ObtenerTFD's attributes, even though this
            ' Async method carries none.
            Me.InvokeAsync("ObtenerTFD", New Object() {nombreUsuario, contrasena, xmlComprobante}, Me.ObtenerTFDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This follows the same pattern as OnObtenerCFDIOperationCompleted, but raises
        ''' ObtenerTFDCompleted.
        ''' </summary>
        Private Sub OnObtenerTFDOperationCompleted(ByVal arg As Object)
            ' Testing the compiler-generated event field for Nothing skips building the event
            ' arguments when no handler is attached, and the result, including any Error, is then
            ' dropped.
            If (Not (Me.ObtenerTFDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through as InvokeAsync reported them,
                ' so one handler has to deal with success, failure and cancellation.
                RaiseEvent ObtenerTFDCompleted(Me, New ObtenerTFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SoapHeaderAplicativoGratuitoValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenerCFDIPrueba", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenerCFDIPrueba(ByVal usuario As String, ByVal contrasena As String, ByVal xmlComprobante As String) As IOAcuseTimbradoCfdi
            ' The test variant takes the same three arguments as ObtenerCFDI under a separate SOAP
            ' action and also sends the header.
            Dim results() As Object = Me.Invoke("ObtenerCFDIPrueba", New Object() {usuario, contrasena, xmlComprobante})
            ' The result type is the same as the non-test operation, so code that handles the
            ' acknowledgement can serve both.
            Return CType(results(0),IOAcuseTimbradoCfdi)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenerCFDIPruebaAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlComprobante As String)
            ' This delegates with a Nothing userState. The parameter is named usuario here rather
            ' than nombreUsuario, but the name string, not the parameter name, chooses the
            ' operation.
            Me.ObtenerCFDIPruebaAsync(usuario, contrasena, xmlComprobante, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenerCFDIPruebaAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal userState As Object)
            ' The callback is cached lazily, as for the other operations. The field is per
            ' instance and not shared between proxies.
            If (Me.ObtenerCFDIPruebaOperationCompleted Is Nothing) Then
                ' This binds the private completion handler for the ObtenerCFDIPrueba test
                ' operation.
                Me.ObtenerCFDIPruebaOperationCompleted = AddressOf Me.OnObtenerCFDIPruebaOperationCompleted
            End If
            ' The operation name must be spelled exactly as the synchronous method. A mismatch
            ' makes InvokeAsync fail to find the method metadata.
            Me.InvokeAsync("ObtenerCFDIPrueba", New Object() {usuario, contrasena, xmlComprobante}, Me.ObtenerCFDIPruebaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises ObtenerCFDIPruebaCompleted. When no handler is attached, a failed test call
        ''' leaves no trace.
        ''' </summary>
        Private Sub OnObtenerCFDIPruebaOperationCompleted(ByVal arg As Object)
            ' This is the same handler-present test as the other operations, using the event's
            ' generated backing field.
            If (Not (Me.ObtenerCFDIPruebaCompletedEvent) Is Nothing) Then
                ' The argument always comes from the InvokeAsync call above, so this cast matches.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new event-argument object is built for each completion. Handlers can keep it
                ' without it being overwritten by the next call.
                RaiseEvent ObtenerCFDIPruebaCompleted(Me, New ObtenerCFDIPruebaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SoapHeaderAplicativoGratuitoValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenerTFDPrueba", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenerTFDPrueba(ByVal usuario As String, ByVal contrasena As String, ByVal xmlComprobante As String) As IOAcuseTimbradoCfdi
            ' This sends the header, because the name resolves to ObtenerTFDPrueba's attributes.
            ' The three arguments go in the order usuario, contrasena, xmlComprobante.
            Dim results() As Object = Me.Invoke("ObtenerTFDPrueba", New Object() {usuario, contrasena, xmlComprobante})
            ' This returns the same acknowledgement type as ObtenerTFD.
            Return CType(results(0),IOAcuseTimbradoCfdi)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenerTFDPruebaAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlComprobante As String)
            ' This delegates with a Nothing userState.
            Me.ObtenerTFDPruebaAsync(usuario, contrasena, xmlComprobante, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenerTFDPruebaAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal userState As Object)
            ' This creates the delegate only once per instance.
            If (Me.ObtenerTFDPruebaOperationCompleted Is Nothing) Then
                Me.ObtenerTFDPruebaOperationCompleted = AddressOf Me.OnObtenerTFDPruebaOperationCompleted
            End If
            ' The attributes on ObtenerTFDPrueba, including the header, govern this asynchronous
            ' request.
            Me.InvokeAsync("ObtenerTFDPrueba", New Object() {usuario, contrasena, xmlComprobante}, Me.ObtenerTFDPruebaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises ObtenerTFDPruebaCompleted with the raw completion data.
        ''' </summary>
        Private Sub OnObtenerTFDPruebaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenerTFDPruebaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four values are forwarded unchanged, so a cancelled call reaches the handler
                ' with Cancelled True and no error filled in here.
                RaiseEvent ObtenerTFDPruebaCompleted(Me, New ObtenerTFDPruebaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SoapHeaderAplicativoGratuitoValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cancelaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelaCFDI(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal pfxBase64 As String, ByVal contrasenaPfx As String) As IOAcuseCancelacion
            ' The certificate bundle and its password travel inside the SOAP body together with
            ' the account credentials. Each Guid in listaUuid is sent as its own element in array
            ' order.
            Dim results() As Object = Me.Invoke("cancelaCFDI", New Object() {nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx})
            ' The acknowledgement comes back as IOAcuseCancelacion rather than the stamping
            ' acknowledgement. A Nothing result is passed through as Nothing.
            Return CType(results(0),IOAcuseCancelacion)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cancelaCFDIAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal pfxBase64 As String, ByVal contrasenaPfx As String)
            ' The short overload passes Nothing as userState. With six data arguments, their
            ' positions must match the full overload exactly, because everything here is a String
            ' except listaUuid.
            Me.cancelaCFDIAsync(nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cancelaCFDIAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal pfxBase64 As String, ByVal contrasenaPfx As String, ByVal userState As Object)
            ' The cancellation callback is cached on first use, like the stamping ones.
            If (Me.cancelaCFDIOperationCompleted Is Nothing) Then
                Me.cancelaCFDIOperationCompleted = AddressOf Me.OncancelaCFDIOperationCompleted
            End If
            ' The argument array keeps the synchronous signature's order. Swapping pfxBase64 and
            ' contrasenaPfx would still compile, since both are strings, but it would send the
            ' wrong values.
            Me.InvokeAsync("cancelaCFDI", New Object() {nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx}, Me.cancelaCFDIOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises cancelaCFDICompleted.
        ''' </summary>
        Private Sub OncancelaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The caller's userState comes back in the event, and it is the only way to match
                ' a completion to the UUID list that was sent.
                RaiseEvent cancelaCFDICompleted(Me, New cancelaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cancelaCFDI_PEM", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelaCFDI_PEM(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal cerBase64 As String, ByVal keyPemBase64 As String) As IOAcuseCancelacion
            ' No SoapHeaderAttribute appears here, so SoapHeaderAplicativoGratuitoValue is not
            ' sent on this call, unlike cancelaCFDI. The certificate and key are passed as
            ' separate Base64 strings instead of one password-protected bundle.
            Dim results() As Object = Me.Invoke("cancelaCFDI_PEM", New Object() {nombreUsuario, contrasena, rfcEmisor, listaUuid, cerBase64, keyPemBase64})
            ' This returns the same cancellation acknowledgement type as cancelaCFDI.
            Return CType(results(0),IOAcuseCancelacion)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cancelaCFDI_PEMAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal cerBase64 As String, ByVal keyPemBase64 As String)
            ' This delegates with a Nothing userState. cerBase64 and keyPemBase64 are both
            ' strings, so their order must not be swapped.
            Me.cancelaCFDI_PEMAsync(nombreUsuario, contrasena, rfcEmisor, listaUuid, cerBase64, keyPemBase64, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cancelaCFDI_PEMAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal cerBase64 As String, ByVal keyPemBase64 As String, ByVal userState As Object)
            ' This is the lazily built callback for the PEM cancellation.
            If (Me.cancelaCFDI_PEMOperationCompleted Is Nothing) Then
                Me.cancelaCFDI_PEMOperationCompleted = AddressOf Me.OncancelaCFDI_PEMOperationCompleted
            End If
            ' No header attribute sits on the synchronous method, so this asynchronous request is
            ' sent without the header too.
            Me.InvokeAsync("cancelaCFDI_PEM", New Object() {nombreUsuario, contrasena, rfcEmisor, listaUuid, cerBase64, keyPemBase64}, Me.cancelaCFDI_PEMOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises cancelaCFDI_PEMCompleted.
        ''' </summary>
        Private Sub OncancelaCFDI_PEMOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelaCFDI_PEMCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent cancelaCFDI_PEMCompleted(Me, New cancelaCFDI_PEMCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("SoapHeaderAplicativoGratuitoValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cancelaCFDIPruebas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelaCFDIPruebas(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal pfxBase64 As String, ByVal contrasenaPfx As String) As IOAcuseCancelacion
            ' Same parameters as cancelaCFDI but a different SOAP action, so the two calls can
            ' differ only in what the service does with them.
            Dim results() As Object = Me.Invoke("cancelaCFDIPruebas", New Object() {nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx})
            ' The test result uses the same IOAcuseCancelacion type as the live cancellation.
            Return CType(results(0),IOAcuseCancelacion)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cancelaCFDIPruebasAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal pfxBase64 As String, ByVal contrasenaPfx As String)
            ' This delegates with a Nothing userState.
            Me.cancelaCFDIPruebasAsync(nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cancelaCFDIPruebasAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal rfcEmisor As String, ByVal listaUuid() As System.Guid, ByVal pfxBase64 As String, ByVal contrasenaPfx As String, ByVal userState As Object)
            ' This is the cached callback for cancelaCFDIPruebasAsync.
            If (Me.cancelaCFDIPruebasOperationCompleted Is Nothing) Then
                Me.cancelaCFDIPruebasOperationCompleted = AddressOf Me.OncancelaCFDIPruebasOperationCompleted
            End If
            ' Because the name resolves to cancelaCFDIPruebas, the header is attached to this
            ' asynchronous call as well.
            Me.InvokeAsync("cancelaCFDIPruebas", New Object() {nombreUsuario, contrasena, rfcEmisor, listaUuid, pfxBase64, contrasenaPfx}, Me.cancelaCFDIPruebasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises cancelaCFDIPruebasCompleted.
        ''' </summary>
        Private Sub OncancelaCFDIPruebasOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelaCFDIPruebasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged, including any Error from a SOAP
                ' fault.
                RaiseEvent cancelaCFDIPruebasCompleted(Me, New cancelaCFDIPruebasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/obtieneNumeroCertificadoPAC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtieneNumeroCertificadoPAC() As String
            ' New Object(-1) {} is an empty array, since this operation takes no parameters. The
            ' reply is returned as a raw string.
            Dim results() As Object = Me.Invoke("obtieneNumeroCertificadoPAC", New Object(-1) {})
            ' A Nothing reply stays Nothing after CType, so callers that print or compare it
            ' should allow for that.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub obtieneNumeroCertificadoPACAsync()
            ' The parameterless overload passes Nothing as userState.
            Me.obtieneNumeroCertificadoPACAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub obtieneNumeroCertificadoPACAsync(ByVal userState As Object)
            ' The callback is cached, as for operations that take arguments.
            If (Me.obtieneNumeroCertificadoPACOperationCompleted Is Nothing) Then
                Me.obtieneNumeroCertificadoPACOperationCompleted = AddressOf Me.OnobtieneNumeroCertificadoPACOperationCompleted
            End If
            ' A new empty argument array is created per call, and no header is attached.
            Me.InvokeAsync("obtieneNumeroCertificadoPAC", New Object(-1) {}, Me.obtieneNumeroCertificadoPACOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises obtieneNumeroCertificadoPACCompleted.
        ''' </summary>
        Private Sub OnobtieneNumeroCertificadoPACOperationCompleted(ByVal arg As Object)
            If (Not (Me.obtieneNumeroCertificadoPACCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The string result stays inside Results, untyped, until the event-argument class
                ' reads it.
                RaiseEvent obtieneNumeroCertificadoPACCompleted(Me, New obtieneNumeroCertificadoPACCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/obtieneFecha", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtieneFecha() As String
            ' The server date comes back as text and is not parsed here, so any conversion and its
            ' format rules are up to the caller.
            Dim results() As Object = Me.Invoke("obtieneFecha", New Object(-1) {})
            ' CType leaves a Nothing reply as Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub obtieneFechaAsync()
            ' This delegates with a Nothing userState.
            Me.obtieneFechaAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub obtieneFechaAsync(ByVal userState As Object)
            ' The callback is created only on the first asynchronous call.
            If (Me.obtieneFechaOperationCompleted Is Nothing) Then
                Me.obtieneFechaOperationCompleted = AddressOf Me.OnobtieneFechaOperationCompleted
            End If
            ' This takes no arguments, sends no header, and uses the obtieneFecha action.
            Me.InvokeAsync("obtieneFecha", New Object(-1) {}, Me.obtieneFechaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises obtieneFechaCompleted.
        ''' </summary>
        Private Sub OnobtieneFechaOperationCompleted(ByVal arg As Object)
            If (Not (Me.obtieneFechaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent obtieneFechaCompleted(Me, New obtieneFechaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/recuperaComprobanteXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function recuperaComprobanteXML(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xml As String, ByVal referencia As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal id_cliente As System.Nullable(Of System.Guid)) As IOAcuseTimbradoCfdi
            ' Because IsNullable is true, a Nothing id_cliente is written as an element marked
            ' xsi:nil rather than left out, so the service always sees the parameter.
            Dim results() As Object = Me.Invoke("recuperaComprobanteXML", New Object() {nombreUsuario, contrasena, xml, referencia, id_cliente})
            ' This returns the stamping acknowledgement type, the same as ObtenerCFDI.
            Return CType(results(0),IOAcuseTimbradoCfdi)
        End Function
        
        '''<remarks/>
        Public Overloads Sub recuperaComprobanteXMLAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xml As String, ByVal referencia As String, ByVal id_cliente As System.Nullable(Of System.Guid))
            ' The Async overloads have no XmlElementAttribute on id_cliente. The Nothing-as-nil
            ' rule still applies, because InvokeAsync serializes using the synchronous method's
            ' parameter metadata.
            Me.recuperaComprobanteXMLAsync(nombreUsuario, contrasena, xml, referencia, id_cliente, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub recuperaComprobanteXMLAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xml As String, ByVal referencia As String, ByVal id_cliente As System.Nullable(Of System.Guid), ByVal userState As Object)
            ' This is the cached callback for recuperaComprobanteXMLAsync.
            If (Me.recuperaComprobanteXMLOperationCompleted Is Nothing) Then
                Me.recuperaComprobanteXMLOperationCompleted = AddressOf Me.OnrecuperaComprobanteXMLOperationCompleted
            End If
            ' The five values keep the synchronous method's order. xml and referencia are both
            ' strings, so they must not be swapped.
            Me.InvokeAsync("recuperaComprobanteXML", New Object() {nombreUsuario, contrasena, xml, referencia, id_cliente}, Me.recuperaComprobanteXMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises recuperaComprobanteXMLCompleted.
        ''' </summary>
        Private Sub OnrecuperaComprobanteXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.recuperaComprobanteXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent recuperaComprobanteXMLCompleted(Me, New recuperaComprobanteXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/obtenerCFDIconReferencia", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtenerCFDIconReferencia(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal referencia As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal id_cliente As System.Nullable(Of System.Guid)) As IOAcuseTimbradoCfdi
            ' Takes the same parameter shapes as recuperaComprobanteXML, and a Nothing id_cliente
            ' is likewise sent as a nil element. No header is attached.
            Dim results() As Object = Me.Invoke("obtenerCFDIconReferencia", New Object() {nombreUsuario, contrasena, xmlComprobante, referencia, id_cliente})
            ' This returns the stamping acknowledgement, the same as the other stamping calls.
            Return CType(results(0),IOAcuseTimbradoCfdi)
        End Function
        
        '''<remarks/>
        Public Overloads Sub obtenerCFDIconReferenciaAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal referencia As String, ByVal id_cliente As System.Nullable(Of System.Guid))
            ' This delegates with a Nothing userState. A Nothing id_cliente is passed as is.
            Me.obtenerCFDIconReferenciaAsync(nombreUsuario, contrasena, xmlComprobante, referencia, id_cliente, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub obtenerCFDIconReferenciaAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal xmlComprobante As String, ByVal referencia As String, ByVal id_cliente As System.Nullable(Of System.Guid), ByVal userState As Object)
            ' This is the lazily created callback for this operation.
            If (Me.obtenerCFDIconReferenciaOperationCompleted Is Nothing) Then
                Me.obtenerCFDIconReferenciaOperationCompleted = AddressOf Me.OnobtenerCFDIconReferenciaOperationCompleted
            End If
            ' The parameter attributes on the synchronous method, including the nullable
            ' id_cliente, apply to this asynchronous request.
            Me.InvokeAsync("obtenerCFDIconReferencia", New Object() {nombreUsuario, contrasena, xmlComprobante, referencia, id_cliente}, Me.obtenerCFDIconReferenciaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises obtenerCFDIconReferenciaCompleted.
        ''' </summary>
        Private Sub OnobtenerCFDIconReferenciaOperationCompleted(ByVal arg As Object)
            If (Not (Me.obtenerCFDIconReferenciaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent obtenerCFDIconReferenciaCompleted(Me, New obtenerCFDIconReferenciaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/obtenerInfoIntegrador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtenerInfoIntegrador(ByVal nombreUsuario As String, ByVal contrasena As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Id_Cliente_Integrador As System.Nullable(Of System.Guid)) As InfoIntegrador
            ' A Nothing Id_Cliente_Integrador is sent as a nil element, not omitted.
            Dim results() As Object = Me.Invoke("obtenerInfoIntegrador", New Object() {nombreUsuario, contrasena, Id_Cliente_Integrador})
            ' InfoIntegrador is the only result type of its kind here. A Nothing reply stays
            ' Nothing.
            Return CType(results(0),InfoIntegrador)
        End Function
        
        '''<remarks/>
        Public Overloads Sub obtenerInfoIntegradorAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal Id_Cliente_Integrador As System.Nullable(Of System.Guid))
            ' This delegates with a Nothing userState.
            Me.obtenerInfoIntegradorAsync(nombreUsuario, contrasena, Id_Cliente_Integrador, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub obtenerInfoIntegradorAsync(ByVal nombreUsuario As String, ByVal contrasena As String, ByVal Id_Cliente_Integrador As System.Nullable(Of System.Guid), ByVal userState As Object)
            ' This is the cached callback for obtenerInfoIntegradorAsync.
            If (Me.obtenerInfoIntegradorOperationCompleted Is Nothing) Then
                Me.obtenerInfoIntegradorOperationCompleted = AddressOf Me.OnobtenerInfoIntegradorOperationCompleted
            End If
            ' The nullable Guid is boxed into the argument array. A Nothing value boxes to Nothing
            ' and is serialized as nil.
            Me.InvokeAsync("obtenerInfoIntegrador", New Object() {nombreUsuario, contrasena, Id_Cliente_Integrador}, Me.obtenerInfoIntegradorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises obtenerInfoIntegradorCompleted.
        ''' </summary>
        Private Sub OnobtenerInfoIntegradorOperationCompleted(ByVal arg As Object)
            If (Not (Me.obtenerInfoIntegradorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent obtenerInfoIntegradorCompleted(Me, New obtenerInfoIntegradorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cancelaSAT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelaSAT(ByVal usuario As String, ByVal contrasena As String, ByVal xmlPeticionSAT As String) As IOAcuseCancelacion
            ' The request is passed as one XML string, unchanged by this client. No header is
            ' attached.
            Dim results() As Object = Me.Invoke("cancelaSAT", New Object() {usuario, contrasena, xmlPeticionSAT})
            ' This returns the cancellation acknowledgement type shared with cancelaCFDI and
            ' cancelaCFDI_PEM.
            Return CType(results(0),IOAcuseCancelacion)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cancelaSATAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlPeticionSAT As String)
            ' This delegates with a Nothing userState.
            Me.cancelaSATAsync(usuario, contrasena, xmlPeticionSAT, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cancelaSATAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlPeticionSAT As String, ByVal userState As Object)
            ' This is the cached callback for cancelaSATAsync.
            If (Me.cancelaSATOperationCompleted Is Nothing) Then
                Me.cancelaSATOperationCompleted = AddressOf Me.OncancelaSATOperationCompleted
            End If
            ' The request XML is serialized as string content in the SOAP body, so its markup is
            ' escaped rather than embedded as elements.
            Me.InvokeAsync("cancelaSAT", New Object() {usuario, contrasena, xmlPeticionSAT}, Me.cancelaSATOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises cancelaSATCompleted.
        ''' </summary>
        Private Sub OncancelaSATOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelaSATCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent cancelaSATCompleted(Me, New cancelaSATCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cancelaSATPruebas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelaSATPruebas(ByVal usuario As String, ByVal contrasena As String, ByVal xmlPeticionSAT As String) As IOAcuseCancelacion
            ' The test variant of cancelaSAT: same arguments, separate SOAP action, no header.
            Dim results() As Object = Me.Invoke("cancelaSATPruebas", New Object() {usuario, contrasena, xmlPeticionSAT})
            ' This returns the same acknowledgement type as cancelaSAT.
            Return CType(results(0),IOAcuseCancelacion)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cancelaSATPruebasAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlPeticionSAT As String)
            ' This delegates with a Nothing userState.
            Me.cancelaSATPruebasAsync(usuario, contrasena, xmlPeticionSAT, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cancelaSATPruebasAsync(ByVal usuario As String, ByVal contrasena As String, ByVal xmlPeticionSAT As String, ByVal userState As Object)
            ' This is the cached callback for cancelaSATPruebasAsync.
            If (Me.cancelaSATPruebasOperationCompleted Is Nothing) Then
                Me.cancelaSATPruebasOperationCompleted = AddressOf Me.OncancelaSATPruebasOperationCompleted
            End If
            ' No header is sent, matching the synchronous method, which carries no
            ' SoapHeaderAttribute.
            Me.InvokeAsync("cancelaSATPruebas", New Object() {usuario, contrasena, xmlPeticionSAT}, Me.cancelaSATPruebasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This raises cancelaSATPruebasCompleted.
        ''' </summary>
        Private Sub OncancelaSATPruebasOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelaSATPruebasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The completion values pass through unchanged.
                RaiseEvent cancelaSATPruebasCompleted(Me, New cancelaSATPruebasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The call started with this userState is stopped, and its Completed event is raised
            ' with Cancelled set to True. Calls started with a different userState are not
            ' affected.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' This decides whether an address counts as a local development service. Both the
        ''' constructor and the Url setter rely on it for the credential rule.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing address counts as not local and is returned before any parsing, so a proxy
            ' with no address yet never triggers the credential change.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri accepts only absolute addresses here. A relative string such as a bare
            ' page name throws UriFormatException out of this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' This is reached only for a localhost host on port 1024 or higher.
                Return true
            End If
            ' Every other address is treated as remote, including https on localhost with its
            ' default port 443.
            Return false
        End Function
    End Class
    
End Namespace
