Namespace FactureHoy40_Pruebas
    ''' <summary>
    ''' SOAP client of Facture Hoy's test CFDI 4.0 stamping service (FacturehoyClass.TimbrarFactureHoy40, PRUEBAS): FactureHoyEmision's
    ''' EmitirTimbrar at the address in the application settings (PrivaVia_FactureHoy40_Pruebas_WsEmisionTimbrado40).
    ''' </summary>
    Public Class WsEmisionTimbrado40
        Inherits FactureHoyEmision

        Public Sub New()
            MyBase.New(My.MySettings.Default.PrivaVia_FactureHoy40_Pruebas_WsEmisionTimbrado40)
        End Sub
    End Class

    ' Arguments of this namespace's completion delegates.
    Public Class EmitirTimbrarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
End Namespace
