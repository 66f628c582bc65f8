namespace Dramerel.eFact.SDK.Utilerias {
    /// <summary>
    /// Aplica una hoja XSLT (texto) a un XML (texto) y regresa el resultado.
    /// </summary>
    internal static class Transformador {
        internal static string Transformar(string xslt, string xml) {
            System.Xml.Xsl.XslCompiledTransform transformador = new System.Xml.Xsl.XslCompiledTransform();
            using (System.Xml.XmlReader hoja = System.Xml.XmlReader.Create(new System.IO.StringReader(xslt)))
                transformador.Load(hoja);
            System.IO.StringWriter salida = new System.IO.StringWriter();
            using (System.Xml.XmlReader entrada = System.Xml.XmlReader.Create(new System.IO.StringReader(xml)))
                transformador.Transform(entrada, null, salida);
            return salida.ToString();
        }
    }
}
