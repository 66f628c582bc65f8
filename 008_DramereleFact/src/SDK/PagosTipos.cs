namespace Dramerel.eFact.SDK
{
    /// <summary>Totales del complemento de recepción de pagos.</summary>
    public class PagosTotales { }

    /// <summary>Un pago del complemento de recepción de pagos.</summary>
    public class PagosPago { }
}
