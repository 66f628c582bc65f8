Namespace com.facturehoy.pruebasclientes
    ''' <summary>
    ''' SOAP client of Facture Hoy's test CFDI 3.2 stamping service (FacturehoyClass.TimbrarFactureHoy, PRUEBAS): FactureHoyEmision's
    ''' EmitirTimbrar at the address in the application settings (PrivaVia_com_facturehoy_pruebasclientes_WsEmisionTimbradoService).
    ''' </summary>
    Public Class WsEmisionTimbradoService
        Inherits FactureHoyEmision

        ''' <summary>
        ''' Parameterless; it reads the test 3.2 setting each time an instance is built. The
        ''' FactureHoyEmision constructor assigns Url only after the SOAP base has been set up.
        ''' </summary>
        Public Sub New()
            MyBase.New(My.MySettings.Default.PrivaVia_com_facturehoy_pruebasclientes_WsEmisionTimbradoService)
        End Sub
    End Class

    ' Arguments of this namespace's completion delegates.
    Public Class CancelaOtroPACCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' This namespace's event-args classes share their names with FactureHoy12's but are
        ''' separate types, so an instance from one namespace cannot be handed where the other's is
        ''' expected.
        ''' </summary>
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    Public Class CancelarCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    Public Class CancelarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    ''' <summary>
    ''' Friend constructor: only this assembly builds these, and the three values become Error,
    ''' Cancelled and UserState of AsyncCompletedEventArgs, with no result added.
    ''' </summary>
    Public Class CancelarEncodeCSDRevocadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    Public Class EmitirTimbrarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' There is no result property here either, so a completion handler learns only about
            ' failure, cancellation and its own state object.
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    Public Class RecuperarAcuseCancelacionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    Public Class RecuperarAcuseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' On the base, RaiseExceptionIfNecessary throws a TargetInvocationException around
            ' exception when it is set; otherwise it throws an InvalidOperationException when
            ' cancelled is True.
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
End Namespace
