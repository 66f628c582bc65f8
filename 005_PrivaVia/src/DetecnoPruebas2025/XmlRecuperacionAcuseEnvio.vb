' Data contract for the reply of RecuperarAcuseEnvio. It shares ErrCode, ErrDesc, Msg, Success and
' Uuid with Xml and adds HashTfd and XmlAcuseEnvio. Members bind by name in ordinal order under
' the contract's namespace, and undeclared elements are kept in ExtensionData. Setters notify only
' on a different string instance or a different Boolean.
Namespace DetecnoPruebas2025
''' <summary>
''' The contract Name and Namespace, not the class name, must match the service's type for these
''' members to bind.
''' </summary>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 Global.System.Runtime.Serialization.DataContractAttribute(Name:="XmlRecuperacionAcuseEnvio", [Namespace]:="http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Interfaces.Services.Wcf"),  _
 Global.System.SerializableAttribute()>  _
Public Class XmlRecuperacionAcuseEnvio
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Holds elements the contract does not declare so they are written back out. NonSerialized
	''' hides it from SerializableAttribute formatters.
	''' </summary>
	<Global.System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ErrCodeField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private ErrDescField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private HashTfdField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private MsgField As String
	
	''' <summary>
	''' Defaults to False, so a reply without this element reads as unsuccessful.
	''' </summary>
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private SuccessField As Boolean
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private UuidField As String
	
	<Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private XmlAcuseEnvioField As String
	
	Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
		Get
			Return Me.extensionDataField
		End Get
		Set
			Me.extensionDataField = value
		End Set
	End Property
	
	<Global.System.Runtime.Serialization.DataMemberAttribute()>  _
	Public Property ErrCode() As String
		Get
			Return Me.ErrCodeField
		End Get
		Set
			' The check is by reference. For example, two separately built strings that both read
			' "0" still count as a change, and the event is raised for the second.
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
			' Compared by value, so only a real flip of Success raises the event.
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
	
	''' <summary>
	''' RaiseEvent skips the call when no handler is attached.
	''' </summary>
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class
End Namespace
