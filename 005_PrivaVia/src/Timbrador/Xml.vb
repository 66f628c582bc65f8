Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Description

Namespace Timbrador
'''<summary>
    '''Clase Xml.
    '''</summary>
    <GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     DebuggerStepThroughAttribute(),  _
     DataContractAttribute(Name:="Xml", [Namespace]:="http://schemas.datacontract.org/2004/07/Timbrador")>  _
    Public Class Xml
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        ''' <summary>
        ''' Keeps response elements that have no matching member here, so a newer service schema
        ''' still deserializes and those elements survive if the object is serialized again. Edits
        ''' made by hand are replaced if the proxy is generated again from the service.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The DataMember attributes sit on the properties, so the wire names come from the
        ''' property names. Renaming a backing field changes nothing on the wire, but renaming a
        ''' property breaks the contract.
        ''' </summary>
        Private AcuseCancField As String
        
        Private BusquedaIdCancelacionXmlField As String
        
        ''' <summary>
        ''' All four operations of DetecnoPacClient return this type, so members a given call does
        ''' not fill stay at their defaults.
        ''' </summary>
        Private CoTfdField As String
        
        Private DocIdField As String
        
        Private ErrCodeField As String
        
        Private ErrDescField As String
        
        Private EstatusCancField As String
        
        Private MsgField As String
        
        Private ServerTimeField As String
        
        Private StrQrField As String
        
        ''' <summary>
        ''' Defaults to False when the response omits it, while the String members default to
        ''' Nothing, so callers must handle Nothing.
        ''' </summary>
        Private SuccessField As Boolean
        
        Private XmlTfdField As String
        
        ''' <summary>
        ''' Required by IExtensibleDataObject; the serializer reads and writes it, and no
        ''' application code needs to set it.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad AcuseCanc.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property AcuseCanc() As String
            Get
                Return Me.AcuseCancField
            End Get
            Set
                Me.AcuseCancField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad BusquedaIdCancelacionXml.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property BusquedaIdCancelacionXml() As String
            Get
                Return Me.BusquedaIdCancelacionXmlField
            End Get
            Set
                Me.BusquedaIdCancelacionXmlField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad CoTfd.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property CoTfd() As String
            Get
                Return Me.CoTfdField
            End Get
            Set
                Me.CoTfdField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad DocId.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property DocId() As String
            Get
                Return Me.DocIdField
            End Get
            Set
                Me.DocIdField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad ErrCode.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property ErrCode() As String
            Get
                Return Me.ErrCodeField
            End Get
            Set
                Me.ErrCodeField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad ErrDesc.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property ErrDesc() As String
            Get
                Return Me.ErrDescField
            End Get
            Set
                Me.ErrDescField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad EstatusCanc.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property EstatusCanc() As String
            Get
                Return Me.EstatusCancField
            End Get
            Set
                Me.EstatusCancField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad Msg.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property Msg() As String
            Get
                Return Me.MsgField
            End Get
            Set
                Me.MsgField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad ServerTime.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property ServerTime() As String
            Get
                Return Me.ServerTimeField
            End Get
            Set
                Me.ServerTimeField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad StrQr.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property StrQr() As String
            Get
                Return Me.StrQrField
            End Get
            Set
                Me.StrQrField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad Success.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property Success() As Boolean
            Get
                Return Me.SuccessField
            End Get
            Set
                Me.SuccessField = value
            End Set
        End Property
        
        '''<summary>
        '''Obtiene o establece el valor de la propiedad XmlTfd.
        '''</summary>
        <DataMemberAttribute()>  _
        Public Property XmlTfd() As String
            Get
                Return Me.XmlTfdField
            End Get
            Set
                Me.XmlTfdField = value
            End Set
        End Property
    End Class
End Namespace
