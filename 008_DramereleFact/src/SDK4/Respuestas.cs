namespace Dramerel.eFact.SDK4
{
    /// <summary>Formato de la imagen del código QR.</summary>
    public enum FormatoQR { JPG = 0, PNG = 1, BMP = 2 }

    /// <summary>Respuesta de los servicios de cancelación del PAC.</summary>
    public class CancelcionServiceResponse
    {
        public string CodigoError { get; set; }
        public string Mensaje { get; set; }
        public string XmlAcuseSAT { get; set; }
    }

    /// <summary>Respuesta de la consulta de estatus de un CFDI (PAC o SAT).</summary>
    public class ConsultaServiceResponse
    {
        public string CodigoError { get; set; }
        public string Mensaje { get; set; }
        public string CodigoEstatus { get; set; }
        public string Estado { get; set; }
        public string EsCancelable { get; set; }
        public string EstatusCancelacion { get; set; }
        public int intEstatus { get; set; }
        public System.DateTime FechaConsulta { get; set; }
    }
}
