Namespace com.facturehoy.wsprod31
    ''' <summary>
    ''' SOAP client of Facture Hoy's production CFDI 3.3 stamping service (FacturehoyClass.TimbrarFactureHoy3_3): FactureHoyEmision's
    ''' EmitirTimbrar at the address in the application settings (PrivaVia_com_facturehoy_wsprod31_WsEmisionTimbrado33).
    ''' </summary>
    Public Class WsEmisionTimbrado33
        Inherits FactureHoyEmision

        ''' <summary>
        ''' Each construction reads the service address anew from the application settings, so a
        ''' changed setting applies to clients created afterwards.
        ''' </summary>
        Public Sub New()
            ' The settings value is passed straight to FactureHoyEmision's constructor, which
            ' therefore receives the endpoint address as its only argument.
            MyBase.New(My.MySettings.Default.PrivaVia_com_facturehoy_wsprod31_WsEmisionTimbrado33)
        End Sub
    End Class

    ' Arguments of this namespace's completion delegates.
    Public Class CodigoConfirmacionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' Only forwards the outcome to AsyncCompletedEventArgs: these four classes keep no answer,
        ''' so a handler can read Error, Cancelled and UserState but no result. The Friend
        ''' constructor means only code in this assembly can create them.
        ''' </summary>
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    ''' <summary>
    ''' Same shape as the class above: no result is stored, only the outcome the base class exposes.
    ''' </summary>
    Public Class EmitirTimbrarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
End Namespace
