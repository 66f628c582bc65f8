' Data contract for the reply of TimbrarCfdi, CancelacionCfdiConXML and ObtenerHoraServidor. One
' type carries the members of all three operations, and each caller reads only the members its
' operation fills. DataContractSerializer binds each element by member name under the contract's
' Name and Namespace. Because no member sets an Order, it writes them in ordinal name order.
' Elements the type does not declare are kept in ExtensionData, so they survive re-serialization.
' Each setter stores the value and raises PropertyChanged only when the stored string is a
' different instance or, for Success, a different Boolean.
Namespace DetecnoPruebas2025
''' <summary>
''' Name and Namespace must match what the service sends. If either differs, the incoming elements
''' no longer bind to these members.
''' </summary>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 Global.System.Runtime.Serialization.DataContractAttribute(Name:="Xml", [Namespace]:="http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Interfaces.Services.Wcf"),  _
 Global.System.SerializableAttribute()>  _
Public Class Xml
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Holds the elements the contract does not declare. NonSerialized keeps serializers that
	''' honour SerializableAttribute away from it, while DataContractSerializer reaches it through
	''' ExtensionData.
	''' </summary>
	<Global.System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	''' <summary>
	''' OptionalField lets a SerializableAttribute formatter accept data that lacks this field. A
	''' missing element leaves the field Nothing.
	''' </summary>
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private AcuseCancField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private BusquedaIdCancelacionXmlField As String
	
	''' <summary>
	''' CoTfd comes before Comprobante on the wire, because in ordinal order an uppercase T sorts
	''' ahead of a lowercase m.
	''' </summary>
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private CoTfdField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ComprobanteField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private DocIdField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ErrCodeField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ErrDescField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private EstatusCancField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private FechaListadoLCOField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private FechaListadoLRFCField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private MsgField As String
	
	''' <summary>
	''' The time arrives as a String, so parsing ObtenerHoraServidor's answer into a date is left to
	''' the caller.
	''' </summary>
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ServerTimeField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private StrQrField As String
	
	''' <summary>
	''' A Boolean has no Nothing state. A reply with no Success element therefore reads as False,
	''' exactly like an explicit failure.
	''' </summary>
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private SuccessField As Boolean
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private UuidField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private XmlTfdField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private XmlUrlField As String
	
	''' <summary>
	''' DataContractSerializer fills this while reading and writes its contents back while writing.
	''' </summary>
	Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
		Get
			Return Me.extensionDataField
		End Get
		Set
			Me.extensionDataField = value
		End Set
	End Property
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
	Public Property AcuseCanc() As String
		Get
			Return Me.AcuseCancField
		End Get
		Set
			' ReferenceEquals compares instances, not text. Assigning a second string with the
			' same characters still stores it and raises AcuseCanc. Assigning the stored instance
			' again, or Nothing over Nothing, changes nothing and raises nothing.
			If (Object.ReferenceEquals(Me.AcuseCancField, value) <> true) Then
				Me.AcuseCancField = value
				Me.RaisePropertyChanged("AcuseCanc")
			End If
		End Set
	End Property
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
	Public Property Success() As Boolean
		Get
			Return Me.SuccessField
		End Get
		Set
			' Success compares by value, so setting True twice in a row raises the event only
			' once.
			If (Me.SuccessField.Equals(value) <> true) Then
				Me.SuccessField = value
				Me.RaisePropertyChanged("Success")
			End If
		End Set
	End Property
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
	''' RaiseEvent does nothing when no handler is attached. Setters that run during
	''' deserialization, before anyone subscribes, therefore notify no one.
	''' </summary>
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class
End Namespace
