' Holds the data contracts that the cancellation client exchanges with the web service. The three
' XmlSerializer classes map their properties to XML elements in the fixed Order given by each
' attribute, and every setter raises PropertyChanged through a protected RaisePropertyChanged.
' CancelacionAsincronoResponse is the type Form1 converts the cancelarAsincrono result into before
' reading status and mensaje. getStatusCancelacionAsincronaRequest is a WCF message contract whose
' public fields become the wrapped request body.
Namespace SolucionFactibleProd
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com/xsd")>  _
    Partial Public Class KeyValue
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for key; the public property is serialized as a nillable element at Order
        ''' 0, ahead of value.
        ''' </summary>
        Private keyField As String
        
        ''' <summary>
        ''' Backing field for value, serialized as the second element of the pair.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
                ' Fires even when the new value equals the old one, because the setter does no
                ' comparison.
                Me.RaisePropertyChanged("key")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' Inside this setter, value is the implicit setter parameter and not the property,
                ' so this line stores the incoming text.
                Me.valueField = value
                Me.RaisePropertyChanged("value")
            End Set
        End Property
        
        ''' <summary>
        ''' The event's delegate is kept in the hidden PropertyChangedEvent field that VB generates
        ''' for it, and RaisePropertyChanged reads that field directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate to a local first means that a handler removed by another thread
            ' between the check and the call cannot leave a null reference to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' The sender is this instance and the argument carries the name passed by the
                ' setter, so listeners can tell which property changed.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com/xsd")>  _
    Partial Public Class CancelacionAsincronoResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for mensaje, the text Form1 writes under the status line in the .cnl or
        ''' .log file.
        ''' </summary>
        Private mensajeField As String
        
        ''' <summary>
        ''' An Integer, not nullable: an absent status element leaves it at 0, which Form1's
        ''' comparison with "200" treats as a failure.
        ''' </summary>
        Private statusField As Integer
        
        ''' <summary>
        ''' Paired with status under XmlSerializer's Specified convention: when False the status
        ''' element is left out on serialization, and it becomes True when a status element is read;
        ''' Form1 does not consult it.
        ''' </summary>
        Private statusFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
                Me.RaisePropertyChanged("mensaje")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                ' Marked XmlIgnore so the flag itself never appears in the XML.
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com/xsd")>  _
    Partial Public Class StatusCancelacionResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for acuseSat, which travels as base64 text that the serializer decodes to
        ''' bytes; it is the first element, before mensaje and status.
        ''' </summary>
        Private acuseSatField() As Byte
        
        Private mensajeField As String
        
        ''' <summary>
        ''' Same rule as in CancelacionAsincronoResponse: a missing status reads as 0 unless
        ''' statusSpecified is checked.
        ''' </summary>
        Private statusField As Integer
        
        Private statusFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true, Order:=0)>  _
        Public Property acuseSat() As Byte()
            Get
                Return Me.acuseSatField
            End Get
            Set
                Me.acuseSatField = value
                Me.RaisePropertyChanged("acuseSat")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
                Me.RaisePropertyChanged("mensaje")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same copy-then-invoke pattern as in KeyValue, repeated because each class declares its
        ''' own event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getStatusCancelacionAsincrona", WrapperNamespace:="http://ws.cfdi.solucionfactible.com", IsWrapped:=true)>  _
    Partial Public Class getStatusCancelacionAsincronaRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public usuario As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public password As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public transactionId As String
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=3),  _
         System.Xml.Serialization.XmlElementAttribute("properties", IsNullable:=true)>  _
        Public properties() As KeyValue
        
        '''<remarks/>
        Public Sub New()
            ' Leaves every body member Nothing, so each of the three nillable string elements is
            ' sent as nil unless it is assigned first.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal usuario As String, ByVal password As String, ByVal transactionId As String, ByVal properties() As KeyValue)
            ' Fields are sent in the Order 0 to 3 set on their MessageBodyMember attributes
            ' (usuario, password, transactionId, properties), inside a
            ' getStatusCancelacionAsincrona wrapper element.
            MyBase.New
            Me.usuario = usuario
            Me.password = password
            Me.transactionId = transactionId
            ' The array is stored by reference, so changes the caller makes to it before sending
            ' appear in the request; each item is written as its own properties element with no
            ' enclosing list element.
            Me.properties = properties
        End Sub
    End Class
    
End Namespace
