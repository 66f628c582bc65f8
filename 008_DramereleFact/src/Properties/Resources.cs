namespace Dramerel.eFact.SDK.Properties {
    /// <summary>
    /// Recursos del SDK: las hojas de transformación de la cadena original y el esquema CFDI 4.0,
    /// incrustados desde la carpeta Resources.
    /// </summary>
    internal static class Resources {
        private static readonly System.Collections.Generic.Dictionary<string, string> cache = new System.Collections.Generic.Dictionary<string, string>();

        private static string Leer(string nombre) {
            lock (cache) {
                string texto;
                if (!cache.TryGetValue(nombre, out texto)) {
                    using (System.IO.Stream s = typeof(Resources).Assembly.GetManifestResourceStream(nombre))
                    using (System.IO.StreamReader r = new System.IO.StreamReader(s, System.Text.Encoding.UTF8))
                        texto = r.ReadToEnd();
                    if (texto.Contains("<xsl:include")) texto = IncluirHojas(texto);
                    cache[nombre] = texto;
                }
                return texto;
            }
        }

        // Las hojas se cargan desde texto, sin ruta base: cada xsl:include de otra hoja incrustada se
        // sustituye por el contenido de esa hoja (con sus declaraciones de espacios de nombres).
        private static string IncluirHojas(string texto) {
            System.Xml.XmlDocument hoja = new System.Xml.XmlDocument();
            hoja.LoadXml(texto);
            System.Xml.XmlElement raiz = hoja.DocumentElement;
            foreach (System.Xml.XmlElement include in raiz.SelectNodes("*[local-name()='include']")) {
                System.Xml.XmlDocument incluida = new System.Xml.XmlDocument();
                incluida.LoadXml(Leer(include.GetAttribute("href")));
                foreach (System.Xml.XmlAttribute a in incluida.DocumentElement.Attributes)
                    if (a.Prefix == "xmlns" && !raiz.HasAttribute(a.Name)) raiz.SetAttribute(a.Name, a.Value);
                foreach (System.Xml.XmlNode n in incluida.DocumentElement.ChildNodes)
                    raiz.InsertBefore(hoja.ImportNode(n, true), include);
                raiz.RemoveChild(include);
            }
            return hoja.OuterXml;
        }

        internal static string cadenaoriginal_3_2 { get { return Leer("CadOri_3_2.xslt"); } }
        internal static string cadenaoriginal_3_3 { get { return Leer("cadenaoriginal_3_3.xslt"); } }
        internal static string cadenaoriginal_4_0 { get { return Leer("cadenaoriginal_4_0.xslt"); } }
        internal static string cadenaoriginal_TFD_1_1 { get { return Leer("cadenaoriginal_TFD_1_1.xslt"); } }
        internal static string cfdv40 { get { return Leer("cfdv40.xsd"); } }
    }
}
