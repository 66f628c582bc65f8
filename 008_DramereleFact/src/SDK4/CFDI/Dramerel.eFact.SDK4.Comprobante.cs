namespace Dramerel.eFact.SDK4.CFDI {
    using System.Xml.Serialization;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/cfd/4", IsNullable=false)]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    [System.Runtime.InteropServices.GuidAttribute("b1505561-febd-4f7b-a003-55bb7f1702fe")]
    public class Comprobante {
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        [System.Xml.Serialization.SoapIgnoreAttribute()]
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="schemaLocation", Namespace="http://www.w3.org/2001/XMLSchema-instance")]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        [System.ComponentModel.Browsable(false)]
        public string xsiSchemaLocation = "http://www.sat.gob.mx/cfd/4 http://www.sat.gob.mx/sitio_internet/cfd/4/cfdv40.xsd";
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteInformacionGlobal informacionGlobalField;
        
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Collections.Generic.List<ComprobanteCfdiRelacionados> cfdiRelacionadosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteEmisor emisorField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteReceptor receptorField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Collections.Generic.List<ComprobanteConcepto> conceptosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteImpuestos impuestosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteComplemento complementoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteAddenda addendaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string serieField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string folioField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.DateTime fechaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string selloField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string formaPagoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string noCertificadoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string certificadoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string condicionesDePagoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal subTotalField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal descuentoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool descuentoFieldSpecified;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string monedaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal tipoCambioField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool tipoCambioFieldSpecified;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal totalField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string tipoDeComprobanteField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string exportacionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string metodoPagoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string lugarExpedicionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string confirmacionField;

        private static System.Xml.Serialization.XmlSerializer _Serializer;

        public void AgregarTipoDeComprobante(string tipoDeComprobante)
        {
            switch (tipoDeComprobante.ToLowerInvariant())
            {
                case "egreso":
                    this.TipoDeComprobante = "E";
                    break;
                case "ingreso":
                    this.TipoDeComprobante = "I";
                    break;
                case "traslado":
                    this.TipoDeComprobante = "T";
                    break;
                case "nomina":
                    this.TipoDeComprobante = "N";
                    break;
                case "pago":
                    this.TipoDeComprobante = "P";
                    break;
                default:
                    this.TipoDeComprobante = "I";
                    break;
            }
        }

        public void AgregarConcepto(ComprobanteConcepto concepto)
        {
            this.conceptosField.Add(concepto);
        }

        public void AgregarAddenda(string addenda)
        {
            try
            {
                if (this.Addenda == null)
                {
                    this.Addenda = new ComprobanteAddenda();
                }
                
                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(addenda);
                this.Addenda.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { }
        }

        public void AgregarComplementoDivisas(Divisas divisas)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = divisas.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoDonat(Donatarias donat)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = donat.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoComercioExterior(ComercioExterior comercio)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = comercio.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementodetallista(detallista detallista)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = detallista.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoINE(INE ine)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = ine.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoImpuestosLocal(ImpuestosLocales implocal)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = implocal.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoleyendas(LeyendasFiscales leyendas)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = leyendas.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoCartaPorte(CartaPorte cartaporte20)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = cartaporte20.Serialize();
                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);
                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch (System.Exception ex)
            {
                string versionSDK = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
                if (ex.InnerException == null)
                {
                    throw new System.Exception("SDK" + versionSDK + "Error al AgregarComplementoCartaPorte. EX:" + ex.Message, ex);
                }
                else
                {
                    throw new System.Exception("SDK" + versionSDK + "Error al AgregarComplementoCartaPorte. INNEREX:" + ex.InnerException.Message, ex);
                }
            }
        }

        public void AgregarComplementoIEDU(instEducativas iedu)
        {
            string xml = iedu.Serialize();
            System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.LoadXml(xml);
            Conceptos[0].ComplementoConcepto = new ComprobanteConceptoComplementoConcepto();
            Conceptos[0].ComplementoConcepto.Any = new System.Collections.Generic.List<System.Xml.XmlElement>();
            Conceptos[0].ComplementoConcepto.Any.Add(xmlDocument.DocumentElement);
        }

        public void AgregarComplementoTerceros(PorCuentadeTerceros terceros)
        {
            string xml = terceros.Serialize();
            System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.LoadXml(xml);
            Conceptos[0].ComplementoConcepto = new ComprobanteConceptoComplementoConcepto();
            Conceptos[0].ComplementoConcepto.Any = new System.Collections.Generic.List<System.Xml.XmlElement>();
            Conceptos[0].ComplementoConcepto.Any.Add(xmlDocument.DocumentElement);
        }

        public void AgregarComplementoNomina(Nomina nomina)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = nomina.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void AgregarComplementoPagos(Pagos pagos)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }
                string xml = pagos.Serialize();

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(xml);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        public void CalculateRetencionesCOM()
        {
            this.CalculaTotalImpuestosRetenidos();
        }

        public void CalculateTrasladosCOM()
        {
            this.CalculaTotalImpuestosTrasladados();
        }

        /// <summary>
        /// Agrega un Complemento en formato Cadena XML, Puede ser valido o invalido, 
        /// la validacion y timbrado lo realiza el webservice del SAT. Una cadena que no es XML bien
        /// formado lanza la excepción del lector XML.
        /// </summary>
        /// <param name="complementoXML">Cadena XML con el complemento generado</param>
        public void AgregarComplementoCadenaXML(string complementoXML)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(complementoXML);

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch
            { throw; }
        }

        /// <summary>
        /// Agrega un complemento del tipo TimbreFiscalDigital al CFDI
        /// </summary>
        /// <param name="timbre">El TimbreFiscalDigital a agregar en el complemento</param>
        public void AgregarComplementoTimbre(TimbreFiscalDigital timbre)
        {
            try
            {
                if (this.Complemento == null)
                {
                    this.Complemento = new ComprobanteComplemento();
                }

                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                sb.Append("<tfd:TimbreFiscalDigital xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" xsi:schemaLocation=\"http://www.sat.gob.mx/TimbreFiscalDigital http://www.sat.gob.mx/sitio_internet/cfd/TimbreFiscalDigital/TimbreFiscalDigitalv11.xsd\"");
                sb.Append(" Version=\"" + (string.IsNullOrEmpty(timbre.Version) ? "1.1" : timbre.Version) + "\"");
                sb.Append(" UUID=\"" + timbre.UUID + "\"");
                sb.Append(" FechaTimbrado=\"" + timbre.FechaTimbrado.ToString("s") + "\"");
                sb.Append(" RfcProvCertif=\"" + timbre.RfcProvCertif + "\"");
                sb.Append(" SelloCFD=\"" + timbre.SelloCFD + "\"");
                sb.Append(" NoCertificadoSAT=\"" + timbre.NoCertificadoSAT + "\"");
                sb.Append(" SelloSAT=\"" + timbre.SelloSAT + "\"");
                sb.Append(" />");

                System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.LoadXml(sb.ToString());

                this.Complemento.Any.Add(xmlDocument.DocumentElement);
            }
            catch 
            {
            }
        }
        
        public Comprobante() {
            this.versionField = "4.0";
            this.Emisor = new ComprobanteEmisor();
            this.Receptor = new ComprobanteReceptor();
            this.Conceptos = new System.Collections.Generic.List<ComprobanteConcepto>();
            this.Impuestos = new ComprobanteImpuestos();
            this.Addenda = null;
            this.Complemento = null;
        }
        
        public ComprobanteInformacionGlobal InformacionGlobal {
            get {
                return this.informacionGlobalField;
            }
            set {
                this.informacionGlobalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("CfdiRelacionados")]
        public System.Collections.Generic.List<ComprobanteCfdiRelacionados> CfdiRelacionados {
            get {
                return this.cfdiRelacionadosField;
            }
            set {
                this.cfdiRelacionadosField = value;
            }
        }
        
        public ComprobanteEmisor Emisor {
            get {
                return this.emisorField;
            }
            set {
                this.emisorField = value;
            }
        }
        
        public ComprobanteReceptor Receptor {
            get {
                return this.receptorField;
            }
            set {
                this.receptorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute("Concepto", IsNullable=false)]
        public System.Collections.Generic.List<ComprobanteConcepto> Conceptos {
            get {
                return this.conceptosField;
            }
            set {
                this.conceptosField = value;
            }
        }
        
        public ComprobanteImpuestos Impuestos {
            get {
                return this.impuestosField;
            }
            set {
                this.impuestosField = value;
            }
        }
        
        public ComprobanteComplemento Complemento {
            get {
                return this.complementoField;
            }
            set {
                this.complementoField = value;
            }
        }
        
        public ComprobanteAddenda Addenda {
            get {
                return this.addendaField;
            }
            set {
                this.addendaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Serie {
            get {
                return this.serieField;
            }
            set {
                this.serieField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Folio {
            get {
                return this.folioField;
            }
            set {
                this.folioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public System.DateTime Fecha {
            get {
                return this.fechaField;
            }
            set {
                System.DateTime Fecha = new System.DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, value.Second);

                if (!(this.fechaField.Equals(Fecha))) {
                    this.fechaField = Fecha;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Sello {
            get {
                return this.selloField;
            }
            set {
                this.selloField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string FormaPago {
            get {
                return this.formaPagoField;
            }
            set {
                this.formaPagoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string NoCertificado {
            get {
                return this.noCertificadoField;
            }
            set {
                this.noCertificadoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Certificado {
            get {
                return this.certificadoField;
            }
            set {
                this.certificadoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CondicionesDePago {
            get {
                return this.condicionesDePagoField;
            }
            set {
                this.condicionesDePagoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal SubTotal {
            get {
                return this.subTotalField;
            }
            set {
                this.subTotalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal Descuento {
            get {
                return this.descuentoField;
            }
            set {
                this.descuentoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DescuentoSpecified {
            get {
                return this.descuentoFieldSpecified;
            }
            set {
                this.descuentoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Moneda {
            get {
                return this.monedaField;
            }
            set {
                this.monedaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal TipoCambio {
            get {
                return this.tipoCambioField;
            }
            set {
                this.tipoCambioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TipoCambioSpecified {
            get {
                return this.tipoCambioFieldSpecified;
            }
            set {
                this.tipoCambioFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal Total {
            get {
                return this.totalField;
            }
            set {
                this.totalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string TipoDeComprobante {
            get {
                return this.tipoDeComprobanteField;
            }
            set {
                this.tipoDeComprobanteField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Exportacion {
            get {
                return this.exportacionField;
            }
            set {
                this.exportacionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string MetodoPago {
            get {
                return this.metodoPagoField;
            }
            set {
                this.metodoPagoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LugarExpedicion {
            get {
                return this.lugarExpedicionField;
            }
            set {
                this.lugarExpedicionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Confirmacion {
            get {
                return this.confirmacionField;
            }
            set {
                this.confirmacionField = value;
            }
        }
       
        /// <summary>
        /// Clona este objeto Comprobante 
        /// </summary>
        /// <returns>El comprobante clonado</returns>
        public virtual Comprobante Clone()
        {
            return this.MemberwiseClone() as Comprobante;
        }
        
        /// <summary>
        /// Cadena original del comprobante
        /// </summary>
        [XmlIgnore]
        public string CadenaOriginal {
            get {
                try
                {
                    return eFact.GenerarCadenaOriginal(this);
                }
                catch
                { 
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Calcula el total Importe de los impuesto Retenidos
        /// </summary>
        public void CalculaTotalImpuestosRetenidos()
        { 
            this.Impuestos.TotalImpuestosRetenidos = 0.00M;
            foreach(ComprobanteImpuestosRetencion retenido in this.Impuestos.Retenciones)
                this.Impuestos.TotalImpuestosRetenidos += retenido.Importe;

            if (this.Impuestos.TotalImpuestosRetenidos > 0) this.Impuestos.TotalImpuestosRetenidosSpecified = true; else this.Impuestos.TotalImpuestosRetenidosSpecified = false;
        }

        /// <summary>
        /// Calcula el total Importe de los impuestos Trasladados
        /// </summary>
        public void CalculaTotalImpuestosTrasladados()
        { 
            this.Impuestos.TotalImpuestosTrasladados = 0.00M;
            foreach(ComprobanteImpuestosTraslado traslado in this.Impuestos.Traslados)
                this.Impuestos.TotalImpuestosTrasladados += traslado.Importe;

            if (this.Impuestos.TotalImpuestosTrasladados > 0) this.Impuestos.TotalImpuestosTrasladadosSpecified = true; else this.Impuestos.TotalImpuestosTrasladadosSpecified = false;
        }

        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if (_Serializer == null)
                {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(Comprobante));
                }
                return _Serializer;
            }
        }

        /// <summary>
        /// Serializa un comprobante
        /// </summary>
        /// <returns>Una cadena XML que representa al comprobante serializado</returns>
        public virtual string Serialize()
        {
            return this.Serialize(true);
        }

        /// <summary>
        /// Serializa un comprobante
        /// </summary>
        /// <param name="includeOriginalString">
        ///     Indica si se debe o no de agregar al final del XML un comentario con la cadena original del comprobante
        /// </param>
        /// <returns>Una cadena XML que representa al comprobante serializado</returns>
        public virtual string Serialize(bool includeOriginalString) {
            string cadena_original = string.Empty;
            if (includeOriginalString)
            {
                cadena_original = "\n<!-- Cadena Original {0} -->\n";
                cadena_original = string.Format(cadena_original, this.CadenaOriginal);
            }

            System.Text.Encoding encoding = System.Text.Encoding.UTF8;

            System.IO.StreamReader reader = null;
            System.IO.MemoryStream mStream = null;

            try 
            {
                mStream = new System.IO.MemoryStream();

                System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
                settings.Encoding = encoding;
                settings.Indent = true;
                settings.NewLineHandling = System.Xml.NewLineHandling.Entitize;
                
                System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(mStream, settings);

                System.Xml.Serialization.XmlSerializerNamespaces xmlNamespaces = new System.Xml.Serialization.XmlSerializerNamespaces();
                xmlNamespaces.Add("cfdi", "http://www.sat.gob.mx/cfd/4");
                xmlNamespaces.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");
                System.Xml.XmlElement Nodo;
                if (this.Conceptos != null)
                {
                    foreach (ComprobanteConcepto con in this.Conceptos)
                    {
                        if (con.ComplementoConcepto != null)
                        {
                            foreach (System.Xml.XmlElement x in con.ComplementoConcepto.Any)
                            {
                                Nodo = x;

                                if (Nodo.Name.Equals("instEducativas") || Nodo.Name.Equals("iedu:instEducativas"))
                                {
                                    xmlNamespaces.Add("iedu", "http://www.sat.gob.mx/iedu");
                                    if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/iedu"))
                                        this.xsiSchemaLocation += " http://www.sat.gob.mx/iedu http://www.sat.gob.mx/sitio_internet/cfd/iedu/iedu.xsd";
                                }

                                if (Nodo.Name.Equals("terceros") || Nodo.Name.Equals("terceros:PorCuentadeTerceros"))
                                {
                                    xmlNamespaces.Add("terceros", "http://www.sat.gob.mx/terceros");
                                    if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/terceros"))
                                        this.xsiSchemaLocation += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                                }
                            }
                        }
                    }
                }
                
                if (this.Complemento != null) {
                    foreach (System.Xml.XmlElement x in this.Complemento.Any)
                    {
                        Nodo = x;

                        if (Nodo.Name.Equals("Divisas") || Nodo.Name.Equals("divisas:Divisas"))
                        {
                            xmlNamespaces.Add("divisas", "http://www.sat.gob.mx/divisas");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/divisas"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/divisas http://www.sat.gob.mx/sitio_internet/cfd/divisas/divisas.xsd";
                        }

                        if (Nodo.Name.Equals("Nomina") || Nodo.Name.Equals("nomina12:Nomina"))
                        {
                            xmlNamespaces.Add("nomina12", "http://www.sat.gob.mx/nomina12");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/nomina12"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
                        }

                        if (Nodo.Name.Equals("cce11") || Nodo.Name.Equals("cce11:ComercioExterior"))
                        {
                            xmlNamespaces.Add("cce11", "http://www.sat.gob.mx/ComercioExterior11");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/ComercioExterior11"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd";
                        }

                        if (Nodo.Name.Equals("detallista") || Nodo.Name.Equals("detallista:detallista"))
                        {
                            xmlNamespaces.Add("detallista", "http://www.sat.gob.mx/detallista");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/detallista"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                        }

                        if (Nodo.Name.Equals("Pagos") || Nodo.Name.Equals("pago20:Pagos"))
                        {
                            xmlNamespaces.Add("pago20", "http://www.sat.gob.mx/Pagos20");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/Pagos20"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/Pagos20 http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos20.xsd";
                        }

                        if (Nodo.Name.Equals("ine") || Nodo.Name.Equals("ine:INE"))
                        {
                            xmlNamespaces.Add("ine", "http://www.sat.gob.mx/ine");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/ine"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
                        }

                        if (Nodo.Name.Equals("donat") || Nodo.Name.Equals("donat:Donatarias"))
                        {
                            xmlNamespaces.Add("donat", "http://www.sat.gob.mx/donat");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/donat"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/donat http://www.sat.gob.mx/sitio_internet/cfd/donat/donat11.xsd";
                        }

                        if (Nodo.Name.Equals("implocal") || Nodo.Name.Equals("implocal:ImpuestosLocales"))
                        {
                            xmlNamespaces.Add("implocal", "http://www.sat.gob.mx/implocal");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/implocal"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                        }

                        if (Nodo.Name.Equals("leyendasFisc") || Nodo.Name.Equals("leyendasFisc:LeyendasFiscales"))
                        {
                            xmlNamespaces.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/leyendasFiscales"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                        }

                        if (Nodo.Name.Equals("aerolineas") || Nodo.Name.Equals("aerolineas:Aerolineas"))
                        {
                            xmlNamespaces.Add("aerolineas", "http://www.sat.gob.mx/aerolineas");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/aerolineas"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/aerolineas http://www.sat.gob.mx/sitio_internet/cfd/aerolineas/aerolineas.xsd";
                        }

                        if (Nodo.Name.Equals("registrofiscal") || Nodo.Name.Equals("registrofiscal:CFDIRegistroFiscal"))
                        {
                            xmlNamespaces.Add("registrofiscal", "http://www.sat.gob.mx/cfdiregistrofiscal");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/cfdiregistrofiscal"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/cfdiregistrofiscal http://www.sat.gob.mx/sitio_internet/cfd/cfdiregistrofiscal/cfdiregistrofiscal.xsd";
                        }

                        if (Nodo.Name.Equals("ecc12") || Nodo.Name.Equals("ecc12:EstadoDeCuentaCombustible"))
                        {
                            xmlNamespaces.Add("ecc12", "http://www.sat.gob.mx/EstadoDeCuentaCombustible12");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/EstadoDeCuentaCombustible12"))
                                this.xsiSchemaLocation += " http://www.sat.gob.mx/EstadoDeCuentaCombustible12 http://www.sat.gob.mx/sitio_internet/cfd/EstadoDeCuentaCombustible/ecc12.xsd";
                        }

                        if (Nodo.Name.Equals("cartaporte20") || Nodo.Name.Equals("cartaporte20:CartaPorte"))
                        {
                            xmlNamespaces.Add("cartaporte20", "http://www.sat.gob.mx/CartaPorte20");
                            if (!this.xsiSchemaLocation.Contains("http://www.sat.gob.mx/CartaPorte20")) this.xsiSchemaLocation += " http://www.sat.gob.mx/CartaPorte20 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte20.xsd";
                        }

                    }

                }

                if (this.TipoDeComprobante.Trim().Equals("T") || this.TipoDeComprobante.Trim().Equals("P") || this.TipoDeComprobante.Trim().Equals("N"))
                {
                    if (this.Impuestos != null)
                    {
                        if (this.Impuestos.Retenciones == null && this.Impuestos.Traslados == null) this.Impuestos = null;
                        else if ((this.Impuestos.Retenciones == null || this.Impuestos.Retenciones.Count == 0) && (this.Impuestos.Traslados == null || this.Impuestos.Traslados.Count == 0)) this.Impuestos = null;
                    }
                }
                
                Serializer.Serialize(writer, this, xmlNamespaces);
                
                mStream.Seek(0, System.IO.SeekOrigin.Begin);

                reader = new System.IO.StreamReader(mStream);

                string returnValue = reader.ReadToEnd();

                returnValue = ReplaceFirst(returnValue, "xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"" + this.xsiSchemaLocation + "\"");

                if(this.Impuestos != null){
                    if(!this.Impuestos.TotalImpuestosRetenidosSpecified)
                        returnValue = returnValue.Replace("totalImpuestosRetenidos=\"0\"", "");
                    
                    if(!this.Impuestos.TotalImpuestosTrasladadosSpecified)
                        returnValue = returnValue.Replace("totalImpuestosTrasladados=\"0\"", "");
                }
                
                return returnValue + cadena_original;
            } finally
            {
                if (reader != null) 
                {
                    reader.Dispose();
                }
                if (mStream != null)
                {
                    mStream.Dispose();
                }
            }
        }

        public string ReplaceFirst(string text, string search, string replace)
        {
            int pos = text.IndexOf(search);
            if (pos < 0)
            {
                return text;
            }
            return text.Substring(0, pos) + replace + text.Substring(pos + search.Length);
        }

        /// <summary>
        /// Deserializa una cadena XML de un comprobante
        /// </summary>
        /// <param name="xml">La cadena XML del comprobante</param>
        /// <returns>El comprobante deserializado</returns>
        public static Comprobante Deserialize(string xml) {
            System.IO.StringReader reader = null;
            try
            {
                reader = new System.IO.StringReader(xml);
                Comprobante comprobante = (Comprobante) Serializer.Deserialize(System.Xml.XmlReader.Create(reader));

                foreach (ComprobanteConcepto concepto in comprobante.Conceptos)
                {
                    if (concepto.Impuestos != null) {
                        if ((concepto.Impuestos.Traslados == null || concepto.Impuestos.Traslados.Count == 0) && (concepto.Impuestos.Retenciones == null || concepto.Impuestos.Retenciones.Count == 0)) concepto.Impuestos = null;
                        else {
                            if (concepto.Impuestos.Traslados == null || concepto.Impuestos.Traslados.Count == 0) concepto.Impuestos.Traslados = null;
                            if (concepto.Impuestos.Retenciones == null || concepto.Impuestos.Retenciones.Count == 0) concepto.Impuestos.Retenciones = null;
                        }
                    }

                    if (concepto.CuentaPredial != null && concepto.CuentaPredial.Count==0) concepto.CuentaPredial=null;
                    
                }

                if (comprobante.Impuestos != null) {
                    if (xml.Contains("totalImpuestosTrasladados")) comprobante.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    if (xml.Contains("totalImpuestosRetenidos")) comprobante.Impuestos.TotalImpuestosRetenidosSpecified = true;

                    if(comprobante.Impuestos.Retenciones != null) 
                        if(comprobante.Impuestos.Retenciones.Count == 0)
                            comprobante.Impuestos.Retenciones = null;

                    if(comprobante.Impuestos.Traslados != null) 
                        if(comprobante.Impuestos.Traslados.Count == 0)
                            comprobante.Impuestos.Traslados = null;
                }
                
                return comprobante;
            } finally
            {
                if (reader != null) 
                {
                    reader.Dispose();
                }
            }
        }

        /// <summary>
        /// Guarda el comprobante en un archivo
        /// </summary>
        /// <param name="fileName">El nombre del archivo</param>
        public virtual void GuardarArchivo(string fileName, bool includeOriginalString = true) {
            System.IO.StreamWriter writer = null;
            
            try {
                string xml = this.Serialize(includeOriginalString);
                writer = new System.IO.StreamWriter(fileName, false, System.Text.Encoding.UTF8);
                writer.WriteLine(xml);
                writer.Close();                
            } finally {
                if (writer != null) 
                {
                    writer.Dispose();
                }
            }
        }

        /// <summary>
        /// Carga un comprobante desde un archivo
        /// </summary>
        /// <param name="fileName">El nombre del archivo</param>
        /// <returns>El comprobante cargado</returns>
        public static Comprobante CargarArchivo(string fileName) {
            //Primero validamos el archivo contra el esquema posteado en pagina del SAT
            System.Xml.XmlDocument _ArchivoXML = new System.Xml.XmlDocument();
            _ArchivoXML.XmlResolver = null;
            System.Collections.Generic.KeyValuePair<bool, string> _ResultadoValidacion;
            string _OuterXML;
            System.Xml.XmlNode _AddendaNode, _NominaNode, _AddendaNodePadre;
            string _Version;
            System.Xml.XmlNamespaceManager _Manager;
            try
            {
                try
                {
                    #region Validamos la version y el esquema del xml            
                    _ArchivoXML.Load(fileName);

                    _Version = new Comprobante().versionField;//Obtenemos la version del CFDI de este componente

                    if (!_ArchivoXML.InnerXml.Contains("Version=\"" + _Version + "\""))
                    {
                        throw new System.Exception("La version de archivo a cargar es diferente a la esperada: CFDI " + _Version + "; Para version CFDI 3.2 favor de usar el componente [Dramerel.eFact.SDK.CFDI.Comprobante.CargarArchivo].");
                    }

                    if (!_ArchivoXML.InnerXml.Contains("TipoDeComprobante=\"P\"")) //Los comprobantes de Pagos no se validan contra el esquema del SAT
                    {
                        //Se remueve el nodo Comprobante.Addenda antes de validar el esquema
                        _Manager = new System.Xml.XmlNamespaceManager(_ArchivoXML.NameTable);
                        _Manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4");
                        _AddendaNode = _ArchivoXML.SelectSingleNode("//cfdi:Addenda", _Manager);

                        _Manager.AddNamespace("nomina12", "http://www.sat.gob.mx/nomina12");
                        _NominaNode = _ArchivoXML.SelectSingleNode("//nomina12:Nomina", _Manager);

                        if (_AddendaNode != null)
                        {
                            _AddendaNodePadre = _AddendaNode.ParentNode;
                            _AddendaNodePadre.RemoveChild(_AddendaNode);

                            _OuterXML = _ArchivoXML.OuterXml;
                            //Se valida el esquema
                            _ResultadoValidacion = Dramerel.eFact.SDK.Utilerias.XmlSchemaValidationErrorCollection.ValidaEsquemaXml(Dramerel.eFact.SDK.Properties.Resources.cfdv40, _OuterXML);
                        }
                        else
                        {
                            //Se valida el esquema
                            _ResultadoValidacion = Dramerel.eFact.SDK.Utilerias.XmlSchemaValidationErrorCollection.ValidaEsquemaXml(Dramerel.eFact.SDK.Properties.Resources.cfdv40, fileName);
                        }

                        if (_ResultadoValidacion.Key == false)
                            throw new System.Exception(_ResultadoValidacion.Value);
                    }
                    else
                    {
                        _NominaNode = null;
                    }

                    #endregion
                }
                catch (System.Exception ex)
                {
                    if (ex.InnerException != null) {
                        throw new System.Exception(ex.InnerException.Message);
                    }
                    else
                    {
                        throw new System.Exception(ex.Message);
                    }
                }
            }
            finally
            {
                _OuterXML = string.Empty;
                _ArchivoXML = null;
                _AddendaNode = null;
                _AddendaNodePadre = null;
            }
            //Fin validacion

            System.IO.FileStream fStream = null;
            System.IO.StreamReader reader = null;
            
            try {
                fStream = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                reader = new System.IO.StreamReader(fStream, System.Text.Encoding.UTF8);
                string xml = reader.ReadToEnd();
                reader.Close();
                fStream.Close();

                if (_NominaNode != null)
                {
                    if (xml.Contains("<nomina12:Deducciones/>"))
                        xml = xml.Replace("<nomina12:Deducciones/>", string.Empty);
                    else if (xml.Contains("<nomina12:Deducciones />"))
                        xml = xml.Replace("<nomina12:Deducciones />", string.Empty);

                    if (xml.Contains("<nomina12:Percepciones/>"))
                        xml = xml.Replace("<nomina12:Percepciones/>", string.Empty);
                    else if (xml.Contains("<nomina12:Percepciones />"))
                        xml = xml.Replace("<nomina12:Percepciones />", string.Empty);

                    _NominaNode = null;
                }

                return Deserialize(xml);
            } finally
            {
                if (fStream != null) 
                {
                    fStream.Dispose();
                }
                if (reader != null)
                {
                    reader.Dispose();
                }
            }
        }

        [System.Diagnostics.DebuggerStepThroughAttribute()]
        public class ComprobanteInformacionGlobal {
            [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
            private string periodicidadField;
            
            [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
            private string mesesField;
            
            [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
            private short añoField;
            
            [System.Xml.Serialization.XmlAttributeAttribute()]
            public string Periodicidad {
                get {
                    return this.periodicidadField;
                }
                set {
                    this.periodicidadField = value;
                }
            }
            
            [System.Xml.Serialization.XmlAttributeAttribute()]
            public string Meses {
                get {
                    return this.mesesField;
                }
                set {
                    this.mesesField = value;
                }
            }
            
            [System.Xml.Serialization.XmlAttributeAttribute()]
            public short Año {
                get {
                    return this.añoField;
                }
                set {
                    this.añoField = value;
                }
            }
        }
    }
}
