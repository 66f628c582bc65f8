namespace Dramerel.eFact.SDK.Utilerias {
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Schema;

    /// <summary>
    /// Errores de validación de un XML contra un esquema XSD.
    /// </summary>
    public class XmlSchemaValidationErrorCollection : List<string> {
        /// <summary>
        /// Valida un XML contra un esquema.
        /// </summary>
        /// <param name="esquema">Texto del esquema XSD.</param>
        /// <param name="xml">Texto XML o ruta del archivo XML.</param>
        /// <returns>Key: true si es válido; Value: los errores encontrados.</returns>
        public static KeyValuePair<bool, string> ValidaEsquemaXml(string esquema, string xml) {
            XmlSchemaValidationErrorCollection errores = new XmlSchemaValidationErrorCollection();
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.XmlResolver = null;
            settings.ValidationType = ValidationType.Schema;
            using (XmlReader xsd = XmlReader.Create(new System.IO.StringReader(esquema)))
                settings.Schemas.Add(null, xsd);
            settings.ValidationEventHandler += (s, e) => errores.Add(string.Format("Línea {0}, posición {1}: {2}", e.Exception.LineNumber, e.Exception.LinePosition, e.Message));

            System.IO.TextReader texto = xml.TrimStart().StartsWith("<") ? (System.IO.TextReader)new System.IO.StringReader(xml) : new System.IO.StreamReader(xml, System.Text.Encoding.UTF8);
            using (texto)
            using (XmlReader reader = XmlReader.Create(texto, settings))
                while (reader.Read()) { }

            return new KeyValuePair<bool, string>(errores.Count == 0, string.Join(System.Environment.NewLine, errores));
        }
    }
}
