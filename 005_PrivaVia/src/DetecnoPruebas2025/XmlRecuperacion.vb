' Data contract for the reply of RecuperarTfd. It declares a subset of the members of Xml under
' the same service namespace. The serializer binds elements by member name and writes them in
' ordinal name order, since no member sets an Order. Unknown elements are kept in ExtensionData.
' Setters raise PropertyChanged only when the new string is a different instance or, for Success,
' a different Boolean.
Namespace DetecnoPruebas2025
''' <summary>
''' The contract Name, not the class name, ties this type to the service's type. Renaming the class
''' alone leaves the name on the wire unchanged.
''' </summary>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 Global.System.Runtime.Serialization.DataContractAttribute(Name:="XmlRecuperacion", [Namespace]:="http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Interfaces.Services.Wcf"),  _
 Global.System.SerializableAttribute()>  _
Public Class XmlRecuperacion
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Receives any reply elements not declared below. NonSerialized keeps SerializableAttribute
	''' formatters from writing it.
	''' </summary>
	<Global.System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ComprobanteField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ErrCodeField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ErrDescField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private FechaListadoLCOField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private FechaListadoLRFCField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private MsgField As String
	
	''' <summary>
	''' Stays False when the reply omits Success, so an absent value and a failure look the same.
	''' </summary>
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private SuccessField As Boolean
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private XmlTfdField As String
	
	Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
		Get
			Return Me.extensionDataField
		End Get
		Set
			Me.extensionDataField = value
		End Set
	End Property
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
	Public Property Comprobante() As String
		Get
			Return Me.ComprobanteField
		End Get
		Set
			' An equal string held in a different instance still counts as a change here and
			' raises the event. The same instance does not.
			If (Object.ReferenceEquals(Me.ComprobanteField, value) <> true) Then
				Me.ComprobanteField = value
				Me.RaisePropertyChanged("Comprobante")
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
	Public Property Success() As Boolean
		Get
			Return Me.SuccessField
		End Get
		Set
			' Boolean Equals compares values, so repeating the same value raises nothing.
			If (Me.SuccessField.Equals(value) <> true) Then
				Me.SuccessField = value
				Me.RaisePropertyChanged("Success")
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
	
	''' <summary>
	''' With no subscribers, RaiseEvent is a no-op, so deserializing an instance notifies no one.
	''' </summary>
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class
End Namespace
