' XmlSerializer type for a certification result in the namespace named by XmlTypeAttribute. Each
' property maps to one element, written in the sequence fixed by its Order value. Members marked
' IsNullable write Nothing as an element with xsi:nil instead of leaving it out, and the byte
' arrays travel as base64 text. fechaTimbrado and status are paired with Specified flags that
' decide whether their elements are written and report whether they were read. Every setter raises
' PropertyChanged without comparing first.
Namespace SolucionFactibleProd
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com/xsd")>  _
Public Class CFDIResultadoCertificacion
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
	
	Private cadenaOriginalField As String
	
	Private certificadoSATField As String
	
	''' <summary>
	''' The base64Binary DataType on cfdiTimbrado makes XmlSerializer encode these bytes as base64
	''' text.
	''' </summary>
	Private cfdiTimbradoField() As Byte
	
	''' <summary>
	''' Being Nullable lets an xsi:nil element read back as Nothing.
	''' </summary>
	Private fechaTimbradoField As System.Nullable(Of Date)
	
	Private fechaTimbradoFieldSpecified As Boolean
	
	Private mensajeField As String
	
	Private qrCodeField() As Byte
	
	Private selloSATField As String
	
	Private statusField As Integer
	
	Private statusFieldSpecified As Boolean
	
	Private uuidField As String
	
	Private versionTFDField As String
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
	Public Property cadenaOriginal() As String
		Get
			Return Me.cadenaOriginalField
		End Get
		Set
			' Raises the event on every assignment, even when the value is unchanged, unlike the
			' setters in the DetecnoPruebas2025 contracts.
			Me.cadenaOriginalField = value
			Me.RaisePropertyChanged("cadenaOriginal")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
	Public Property certificadoSAT() As String
		Get
			Return Me.certificadoSATField
		End Get
		Set
			Me.certificadoSATField = value
			Me.RaisePropertyChanged("certificadoSAT")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true, Order:=2)>  _
	Public Property cfdiTimbrado() As Byte()
		Get
			Return Me.cfdiTimbradoField
		End Get
		Set
			Me.cfdiTimbradoField = value
			Me.RaisePropertyChanged("cfdiTimbrado")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
	Public Property fechaTimbrado() As System.Nullable(Of Date)
		Get
			Return Me.fechaTimbradoField
		End Get
		Set
			Me.fechaTimbradoField = value
			Me.RaisePropertyChanged("fechaTimbrado")
		End Set
	End Property
	
	''' <summary>
	''' XmlSerializer writes fechaTimbrado only when this is True, and sets it True when it reads
	''' the element. Setting a date without setting this flag drops the date from the output.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()>  _
	Public Property fechaTimbradoSpecified() As Boolean
		Get
			Return Me.fechaTimbradoFieldSpecified
		End Get
		Set
			Me.fechaTimbradoFieldSpecified = value
			Me.RaisePropertyChanged("fechaTimbradoSpecified")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
	Public Property mensaje() As String
		Get
			Return Me.mensajeField
		End Get
		Set
			Me.mensajeField = value
			Me.RaisePropertyChanged("mensaje")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true, Order:=5)>  _
	Public Property qrCode() As Byte()
		Get
			Return Me.qrCodeField
		End Get
		Set
			Me.qrCodeField = value
			Me.RaisePropertyChanged("qrCode")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=6)>  _
	Public Property selloSAT() As String
		Get
			Return Me.selloSATField
		End Get
		Set
			Me.selloSATField = value
			Me.RaisePropertyChanged("selloSAT")
		End Set
	End Property
	
	''' <summary>
	''' An Integer without IsNullable cannot be nil. An absent element leaves 0, so check
	''' statusSpecified to tell that case apart from a real 0.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
	Public Property status() As Integer
		Get
			Return Me.statusField
		End Get
		Set
			Me.statusField = value
			Me.RaisePropertyChanged("status")
		End Set
	End Property
	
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
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
	Public Property uuid() As String
		Get
			Return Me.uuidField
		End Get
		Set
			Me.uuidField = value
			Me.RaisePropertyChanged("uuid")
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=9)>  _
	Public Property versionTFD() As String
		Get
			Return Me.versionTFDField
		End Get
		Set
			Me.versionTFDField = value
			Me.RaisePropertyChanged("versionTFD")
		End Set
	End Property
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class
End Namespace
