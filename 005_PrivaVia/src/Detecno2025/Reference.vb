' Defines three data contracts and a WCF client that exchanges them with a remote service. Each
' client method passes its arguments unchanged to the typed channel that ClientBase builds from
' the configured or supplied endpoint. DataContractSerializer then turns the reply into Xml,
' XmlRecuperacion or XmlRecuperacionAcuseEnvio. Xml is the reply type of three different
' operations, so which of its members are filled depends on the call that produced it. All three
' contracts keep unmatched reply elements in ExtensionData, and their setters raise
' PropertyChanged only when the stored reference or value changes.
Option Strict On
Option Explicit On
Imports System.Runtime.Serialization

Namespace Detecno2025
    
    ''' <summary>
    ''' The contract Name and Namespace must stay equal to the service's schema, because
    ''' DataContractSerializer matches reply elements by name and namespace. SerializableAttribute
    ''' also allows formatter-based serialization of the same object, which works on the private
    ''' fields rather than on the DataMember properties.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="Xml", [Namespace]:="http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Interfaces.Services.Wcf"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class Xml
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds reply elements that no DataMember matches, so they are written back if this object
        ''' is serialized again by DataContractSerializer. NonSerialized keeps this field out of
        ''' formatter-based serialization, so that path drops those elements.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept a stream that lacks this field
        ''' and leave it Nothing. The DataMember defaults also leave it Nothing when a reply omits
        ''' the element, because no member here is marked IsRequired.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AcuseCancField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BusquedaIdCancelacionXmlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CoTfdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ComprobanteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrDescField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusCancField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaListadoLCOField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaListadoLRFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MsgField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ServerTimeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StrQrField As String
        
        ''' <summary>
        ''' This is a value-type field, so a reply without a Success element leaves it False, the
        ''' same as an explicit false; this member alone can't tell the two cases apart.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SuccessField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UuidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private XmlTfdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private XmlUrlField As String
        
        ''' <summary>
        ''' Browsable(False) hides this from property grids. The serializer reaches it through
        ''' IExtensibleDataObject, not as a data member, so it never appears as an element of its
        ''' own.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Name or Order is given, so the element name is the property name and
        ''' DataContractSerializer expects the members in alphabetical order. Renaming a property
        ''' therefore changes both the expected element name and its position in the reply.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AcuseCanc() As String
            Get
                Return Me.AcuseCancField
            End Get
            Set
                ' ReferenceEquals tests string identity, not text. Setting Nothing over Nothing,
                ' or the same instance again, raises nothing. Two separately built strings that
                ' both read "A" are different instances, so the second assignment still stores the
                ' value and raises PropertyChanged.
                If (Object.ReferenceEquals(Me.AcuseCancField, value) <> true) Then
                    Me.AcuseCancField = value
                    Me.RaisePropertyChanged("AcuseCanc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BusquedaIdCancelacionXml() As String
            Get
                Return Me.BusquedaIdCancelacionXmlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BusquedaIdCancelacionXmlField, value) <> true) Then
                    Me.BusquedaIdCancelacionXmlField = value
                    Me.RaisePropertyChanged("BusquedaIdCancelacionXml")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CoTfd() As String
            Get
                Return Me.CoTfdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CoTfdField, value) <> true) Then
                    Me.CoTfdField = value
                    Me.RaisePropertyChanged("CoTfd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Comprobante() As String
            Get
                Return Me.ComprobanteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ComprobanteField, value) <> true) Then
                    Me.ComprobanteField = value
                    Me.RaisePropertyChanged("Comprobante")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DocId() As String
            Get
                Return Me.DocIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DocIdField, value) <> true) Then
                    Me.DocIdField = value
                    Me.RaisePropertyChanged("DocId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrCode() As String
            Get
                Return Me.ErrCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrCodeField, value) <> true) Then
                    Me.ErrCodeField = value
                    Me.RaisePropertyChanged("ErrCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrDesc() As String
            Get
                Return Me.ErrDescField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrDescField, value) <> true) Then
                    Me.ErrDescField = value
                    Me.RaisePropertyChanged("ErrDesc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EstatusCanc() As String
            Get
                Return Me.EstatusCancField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusCancField, value) <> true) Then
                    Me.EstatusCancField = value
                    Me.RaisePropertyChanged("EstatusCanc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FechaListadoLCO() As String
            Get
                Return Me.FechaListadoLCOField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaListadoLCOField, value) <> true) Then
                    Me.FechaListadoLCOField = value
                    Me.RaisePropertyChanged("FechaListadoLCO")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FechaListadoLRFC() As String
            Get
                Return Me.FechaListadoLRFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaListadoLRFCField, value) <> true) Then
                    Me.FechaListadoLRFCField = value
                    Me.RaisePropertyChanged("FechaListadoLRFC")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Msg() As String
            Get
                Return Me.MsgField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MsgField, value) <> true) Then
                    Me.MsgField = value
                    Me.RaisePropertyChanged("Msg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ServerTime() As String
            Get
                Return Me.ServerTimeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ServerTimeField, value) <> true) Then
                    Me.ServerTimeField = value
                    Me.RaisePropertyChanged("ServerTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StrQr() As String
            Get
                Return Me.StrQrField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StrQrField, value) <> true) Then
                    Me.StrQrField = value
                    Me.RaisePropertyChanged("StrQr")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Success is the only non-string member, and its setter compares by value rather than by
        ''' reference.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Success() As Boolean
            Get
                Return Me.SuccessField
            End Get
            Set
                ' Boolean Equals compares values, so only a real flip between True and False
                ' raises the event. Setting False on a new instance raises nothing, because the
                ' field already starts as False.
                If (Me.SuccessField.Equals(value) <> true) Then
                    Me.SuccessField = value
                    Me.RaisePropertyChanged("Success")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Uuid() As String
            Get
                Return Me.UuidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UuidField, value) <> true) Then
                    Me.UuidField = value
                    Me.RaisePropertyChanged("Uuid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property XmlTfd() As String
            Get
                Return Me.XmlTfdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.XmlTfdField, value) <> true) Then
                    Me.XmlTfdField = value
                    Me.RaisePropertyChanged("XmlTfd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property XmlUrl() As String
            Get
                Return Me.XmlUrlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.XmlUrlField, value) <> true) Then
                    Me.XmlUrlField = value
                    Me.RaisePropertyChanged("XmlUrl")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers run synchronously inside the setter, on whichever thread assigns the property.
        ''' A handler can only attach once an instance exists, so the property writes made while a
        ''' fresh reply is deserialized have no subscriber.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This is protected so a derived class can raise the event for its own properties. Each
        ''' setter passes its own name as a string literal, so renaming a property also means
        ''' updating that literal, or listeners will see a stale name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' In VB, RaiseEvent does nothing when no handler is attached, so the setters work
            ' without any subscriber and need no null check.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This class has the same shape and setter behavior as Xml but only eight data members. The
    ''' namespace literal is split with &amp; across two lines, and the joined text must equal the
    ''' namespace on Xml. An Xml-only element such as Uuid arriving in this reply lands in
    ''' ExtensionData instead of causing a failure.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="XmlRecuperacion", [Namespace]:="http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Interfa"& _
        "ces.Services.Wcf"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class XmlRecuperacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This works as on Xml: unmatched elements are kept for another DataContractSerializer
        ''' pass but dropped by formatter-based serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ComprobanteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrDescField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaListadoLCOField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaListadoLRFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MsgField As String
        
        ''' <summary>
        ''' Success again defaults to False when the reply omits it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SuccessField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private XmlTfdField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Comprobante and XmlTfd are typed as String. Any markup they hold therefore arrives as
        ''' plain text, and the caller must parse it separately.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Comprobante() As String
            Get
                Return Me.ComprobanteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ComprobanteField, value) <> true) Then
                    Me.ComprobanteField = value
                    Me.RaisePropertyChanged("Comprobante")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrCode() As String
            Get
                Return Me.ErrCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrCodeField, value) <> true) Then
                    Me.ErrCodeField = value
                    Me.RaisePropertyChanged("ErrCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrDesc() As String
            Get
                Return Me.ErrDescField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrDescField, value) <> true) Then
                    Me.ErrDescField = value
                    Me.RaisePropertyChanged("ErrDesc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FechaListadoLCO() As String
            Get
                Return Me.FechaListadoLCOField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaListadoLCOField, value) <> true) Then
                    Me.FechaListadoLCOField = value
                    Me.RaisePropertyChanged("FechaListadoLCO")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FechaListadoLRFC() As String
            Get
                Return Me.FechaListadoLRFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaListadoLRFCField, value) <> true) Then
                    Me.FechaListadoLRFCField = value
                    Me.RaisePropertyChanged("FechaListadoLRFC")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Msg() As String
            Get
                Return Me.MsgField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MsgField, value) <> true) Then
                    Me.MsgField = value
                    Me.RaisePropertyChanged("Msg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Success() As Boolean
            Get
                Return Me.SuccessField
            End Get
            Set
                ' Success is compared by value here as well, so re-assigning the current value
                ' raises no event.
                If (Me.SuccessField.Equals(value) <> true) Then
                    Me.SuccessField = value
                    Me.RaisePropertyChanged("Success")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property XmlTfd() As String
            Get
                Return Me.XmlTfdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.XmlTfdField, value) <> true) Then
                    Me.XmlTfdField = value
                    Me.RaisePropertyChanged("XmlTfd")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Each contract declares its own event and raiser; the three share no base type other than
        ''' Object. A handler written for one class therefore can't subscribe through a common type.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This is the reply contract of RecuperarAcuseEnvio. It has seven data members and carries
    ''' HashTfd and XmlAcuseEnvio instead of Comprobante and XmlTfd. Its split namespace literal
    ''' joins to the same text as the other two contracts.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="XmlRecuperacionAcuseEnvio", [Namespace]:="http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Inte"& _
        "rfaces.Services.Wcf"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class XmlRecuperacionAcuseEnvio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrDescField As String
        
        ''' <summary>
        ''' In alphabetical order HashTfd falls between ErrDesc and Msg, which is where the
        ''' serializer expects its element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HashTfdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MsgField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SuccessField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UuidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private XmlAcuseEnvioField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrCode() As String
            Get
                Return Me.ErrCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrCodeField, value) <> true) Then
                    Me.ErrCodeField = value
                    Me.RaisePropertyChanged("ErrCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrDesc() As String
            Get
                Return Me.ErrDescField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrDescField, value) <> true) Then
                    Me.ErrDescField = value
                    Me.RaisePropertyChanged("ErrDesc")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property HashTfd() As String
            Get
                Return Me.HashTfdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.HashTfdField, value) <> true) Then
                    Me.HashTfdField = value
                    Me.RaisePropertyChanged("HashTfd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Msg() As String
            Get
                Return Me.MsgField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MsgField, value) <> true) Then
                    Me.MsgField = value
                    Me.RaisePropertyChanged("Msg")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Success works as on the other contracts: it is False when absent and raises an event
        ''' only on a real change.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Success() As Boolean
            Get
                Return Me.SuccessField
            End Get
            Set
                If (Me.SuccessField.Equals(value) <> true) Then
                    Me.SuccessField = value
                    Me.RaisePropertyChanged("Success")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Uuid() As String
            Get
                Return Me.UuidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UuidField, value) <> true) Then
                    Me.UuidField = value
                    Me.RaisePropertyChanged("Uuid")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAcuseEnvio is a String, so its content arrives as text and needs separate parsing if
        ''' the caller wants its structure.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property XmlAcuseEnvio() As String
            Get
                Return Me.XmlAcuseEnvioField
            End Get
            Set
                If (Object.ReferenceEquals(Me.XmlAcuseEnvioField, value) <> true) Then
                    Me.XmlAcuseEnvioField = value
                    Me.RaisePropertyChanged("XmlAcuseEnvio")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This raiser works the same way as in the other two contracts: it does nothing without
        ''' handlers and runs synchronously on the setter's thread.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This client is a thin WCF proxy. Every operation delegates to the channel from ClientBase
    ''' with no validation, retry or error mapping. Failures surface as the usual WCF exceptions,
    ''' such as FaultException, CommunicationException or TimeoutException. Once the channel faults,
    ''' the instance can't be reused, and Close or Dispose on a faulted instance throws, so callers
    ''' usually Abort it and create a new client.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DetecnoPacClient
        Inherits System.ServiceModel.ClientBase(Of Global.PrivaVia.Detecno2025.IDetecnoPac)
        Implements Global.PrivaVia.Detecno2025.IDetecnoPac
        
        ''' <summary>
        ''' Uses the single client endpoint in configuration whose contract is this interface.
        ''' ClientBase throws InvalidOperationException when no such endpoint exists or when more
        ''' than one does.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks a named endpoint element from configuration and takes both its binding and its
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the named configuration's binding and behaviors but replaces its address with the
        ''' given URI string. A malformed string fails when the EndpointAddress is built.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' This works like the string overload, but takes an EndpointAddress, which can also carry
        ''' identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint entirely in code, so no configuration element is read for the
        ''' binding or the address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The channel is created on the first access to Channel and reused for later calls on this
        ''' instance. The reply is whatever the service returns, deserialized into Xml. This method
        ''' adds no checks on empty or Nothing arguments; they reach the service as they are.
        ''' </summary>
        Public Function TimbrarCfdi(ByVal usuario As String, ByVal password As String, ByVal cfdi As String, ByVal origen As String) As Xml Implements IDetecnoPac.TimbrarCfdi
            Return MyBase.Channel.TimbrarCfdi(usuario, password, cfdi, origen)
        End Function
        
        ''' <summary>
        ''' This is the task-based form of the same operation. The Task completes with the Xml reply
        ''' or faults with the exception the synchronous call would throw, so the client should stay
        ''' open until the Task finishes.
        ''' </summary>
        Public Function TimbrarCfdiAsync(ByVal usuario As String, ByVal password As String, ByVal cfdi As String, ByVal origen As String) As System.Threading.Tasks.Task(Of Xml) Implements IDetecnoPac.TimbrarCfdiAsync
            Return MyBase.Channel.TimbrarCfdiAsync(usuario, password, cfdi, origen)
        End Function
        
        ''' <summary>
        ''' This shares the Xml reply type with TimbrarCfdi and ObtenerHoraServidor. The returned
        ''' object alone doesn't show which operation produced it, so callers must keep that
        ''' context.
        ''' </summary>
        Public Function CancelacionCfdiConXML(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal xmlCancelacion As String) As Xml Implements IDetecnoPac.CancelacionCfdiConXML
            Return MyBase.Channel.CancelacionCfdiConXML(usuario, password, rfcEmisor, xmlCancelacion)
        End Function
        
        ''' <summary>
        ''' This is the task-based form of the cancellation call. Its result is the same Xml type as
        ''' the synchronous call, and a failure arrives as a faulted Task.
        ''' </summary>
        Public Function CancelacionCfdiConXMLAsync(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal xmlCancelacion As String) As System.Threading.Tasks.Task(Of Xml) Implements IDetecnoPac.CancelacionCfdiConXMLAsync
            Return MyBase.Channel.CancelacionCfdiConXMLAsync(usuario, password, rfcEmisor, xmlCancelacion)
        End Function
        
        ''' <summary>
        ''' Passes docId and uuid straight through and returns the narrower XmlRecuperacion. How an
        ''' empty key is handled is decided by the service, not by this proxy.
        ''' </summary>
        Public Function RecuperarTfd(ByVal usuario As String, ByVal password As String, ByVal docId As String, ByVal uuid As String) As XmlRecuperacion Implements IDetecnoPac.RecuperarTfd
            Return MyBase.Channel.RecuperarTfd(usuario, password, docId, uuid)
        End Function
        
        ''' <summary>
        ''' This is the task-based form of RecuperarTfd. It shares the channel with the synchronous
        ''' methods, so a fault here also leaves the instance unusable for the other calls.
        ''' </summary>
        Public Function RecuperarTfdAsync(ByVal usuario As String, ByVal password As String, ByVal docId As String, ByVal uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacion) Implements IDetecnoPac.RecuperarTfdAsync
            Return MyBase.Channel.RecuperarTfdAsync(usuario, password, docId, uuid)
        End Function
        
        ''' <summary>
        ''' Takes three parameters instead of four and returns XmlRecuperacionAcuseEnvio, whose
        ''' members differ from those of Xml.
        ''' </summary>
        Public Function RecuperarAcuseEnvio(ByVal usuario As String, ByVal password As String, ByVal uuid As String) As XmlRecuperacionAcuseEnvio Implements IDetecnoPac.RecuperarAcuseEnvio
            Return MyBase.Channel.RecuperarAcuseEnvio(usuario, password, uuid)
        End Function
        
        ''' <summary>
        ''' This is the task-based form of RecuperarAcuseEnvio. Its result type and failure behavior
        ''' match the synchronous call.
        ''' </summary>
        Public Function RecuperarAcuseEnvioAsync(ByVal usuario As String, ByVal password As String, ByVal uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacionAcuseEnvio) Implements IDetecnoPac.RecuperarAcuseEnvioAsync
            Return MyBase.Channel.RecuperarAcuseEnvioAsync(usuario, password, uuid)
        End Function
        
        ''' <summary>
        ''' Sends no arguments and no credentials, yet returns the full Xml contract. Members the
        ''' reply doesn't include stay Nothing, or False for Success.
        ''' </summary>
        Public Function ObtenerHoraServidor() As Xml Implements IDetecnoPac.ObtenerHoraServidor
            Return MyBase.Channel.ObtenerHoraServidor
        End Function
        
        ''' <summary>
        ''' This is the task-based form of the parameterless call. Like the other async methods, it
        ''' returns the channel's Task directly without awaiting it here.
        ''' </summary>
        Public Function ObtenerHoraServidorAsync() As System.Threading.Tasks.Task(Of Xml) Implements IDetecnoPac.ObtenerHoraServidorAsync
            Return MyBase.Channel.ObtenerHoraServidorAsync
        End Function
    End Class
End Namespace
