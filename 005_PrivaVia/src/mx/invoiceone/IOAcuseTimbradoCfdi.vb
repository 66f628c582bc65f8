Namespace mx.invoiceone

    ''' <summary>A stamping answer (ObtenerCFDI, ObtenerTFD and their test and recovery variants): the stamped CFDI, or the TFD alone, in Xml.</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class IOAcuseTimbradoCfdi
        ''' <summary>
        ''' XmlSerializer fills this from the answer; the XML is kept as plain text, and nothing in
        ''' this class parses or checks it.
        ''' </summary>
        Public Property Xml As String
    End Class

    ''' <summary>A cancellation answer: SAT's acuse and the status of the first UUID.</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class IOAcuseCancelacion
        ''' <summary>
        ''' The acuse is likewise held as a string, exactly as the service sent it.
        ''' </summary>
        Public Property Acuse As String
        ''' <summary>
        ''' XmlSerializer maps this element's text to an EnumCancelado member by name; text that
        ''' matches no member makes deserialization throw, so the whole answer is lost, not only
        ''' this field.
        ''' </summary>
        Public Property Estatus As EnumCancelado
    End Class

    ''' <summary>Answer of obtenerInfoIntegrador, which the part does not read.</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class InfoIntegrador
    End Class

    ''' <summary>SOAP header of TimbreCFDI's stamping and cancelling calls; sent only when set.</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=False)> _
    Public Class SoapHeaderAplicativoGratuito
        Inherits System.Web.Services.Protocols.SoapHeader
    End Class

    ''' <summary>Arguments of TimbreCFDI's completion events: Result is the call's answer (it throws the call's error, if any).</summary>
    Public MustInherit Class CompletadoInvoiceOne(Of T)
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' The return values given to the constructor; the reference is stored, not copied, and
        ''' only element 0 is ever read, through Result.
        ''' </summary>
        Private ReadOnly results() As Object
        ''' <summary>
        ''' exception, cancelled and userState go to the base class, which exposes them as Error,
        ''' Cancelled and UserState; results is kept even when the call failed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        ''' <summary>
        ''' Generic, so each operation's arguments get a typed answer from this one property; each
        ''' subclass only fixes T.
        ''' </summary>
        Public ReadOnly Property Result() As T
            Get
                ' Throws before anything is read: a TargetInvocationException wrapping Error if
                ' the call failed, or an InvalidOperationException if it was cancelled. A handler
                ' should therefore check Error and Cancelled before reading Result, or catch.
                Me.RaiseExceptionIfNecessary()
                ' A Nothing in element 0 gives Nothing for the class types used here; a Nothing or
                ' empty array throws instead, and an element that is not a T fails the cast.
                Return CType(Me.results(0), T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The subclasses differ only in the T they fix: the six stamping and recovery operations
    ''' answer IOAcuseTimbradoCfdi, the five cancellation ones IOAcuseCancelacion, the two lookups
    ''' String and obtenerInfoIntegrador InfoIntegrador.
    ''' </summary>
    Public Class ObtenerCFDICompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseTimbradoCfdi)
        ''' <summary>
        ''' Each constructor just passes all four values to CompletadoInvoiceOne; no subclass adds
        ''' state or checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class ObtenerCFDIPruebaCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseTimbradoCfdi)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class ObtenerTFDCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseTimbradoCfdi)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class ObtenerTFDPruebaCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseTimbradoCfdi)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class obtenerCFDIconReferenciaCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseTimbradoCfdi)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class recuperaComprobanteXMLCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseTimbradoCfdi)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Cancellation answers are read the same way, so a failed cancellation throws on Result and
    ''' never gives a partial acuse.
    ''' </summary>
    Public Class cancelaCFDICompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseCancelacion)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class cancelaCFDIPruebasCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseCancelacion)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class cancelaCFDI_PEMCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseCancelacion)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class cancelaSATCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseCancelacion)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class cancelaSATPruebasCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of IOAcuseCancelacion)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Result here is an InfoIntegrador, which declares no members, so XmlSerializer keeps none of
    ''' the answer's content; only success, error or cancellation can be learned from these
    ''' arguments.
    ''' </summary>
    Public Class obtenerInfoIntegradorCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of InfoIntegrador)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' String answers: a Nothing element 0 comes back as Nothing, not as an empty string.
    ''' </summary>
    Public Class obtieneFechaCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class obtieneNumeroCertificadoPACCompletedEventArgs
        Inherits CompletadoInvoiceOne(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
End Namespace
