/*
 * Reads values from a CFDI XML file into public string fields and edits its concepts block. LeeXml
 * loads the file and reads attributes of the cfdi:Comprobante, cfdi:Emisor, cfdi:Receptor and
 * tfd:TimbreFiscalDigital elements. It uses lowercase attribute names for version 3.2 and
 * capitalized names otherwise, then fills CadenaOriginal from ext:CadenaOriginal or builds it from
 * the stamp values. ReemplazaNodos replaces the content of cfdi:Conceptos with a given fragment.
 * LeeXmlCanc reads EstatusUUID from a Folios element. Missing attributes are skipped silently and
 * fields keep earlier values, so reusing an instance across files can mix data.
 */
using System;
using System.IO;
using System.Xml.XPath;
using System.Xml;
using System.Configuration;
using System.Data.SqlClient;

namespace NorbeRia
{
    public class Xml
    {
        // Global para el manejo del ticket o identificador del archivo
        public string Serie = "";
        /// <summary>
        /// Holds the Comprobante folio attribute, not a separate invoice number.
        /// </summary>
        public string Factura = "";

        // manejo de variables de Xml
        public string FechaEmision = "";
        public string Sello = "";
        public string noCertificado = "";
        public string certificado = "";
        public string RFCEmisor = "";
        public string RFCReceptor = "";
        public string UUID = "";
        public string FechaTimbrado = "";
        public string selloCFD = "";
        public string noCertificadoSAT = "";
        public string selloSAT = "";
        public string CadenaOriginal = "";
        public string Version = "";
        /// <summary>
        /// Set only by LeeXmlCanc, from the EstatusUUID child of Folios.
        /// </summary>
        public string EstatusUUID = "";

        //busqueda de informacion a traves de la base de datos
        public string Folio = "";
        public string SubTotal = "";
        public string Total = "";
        public string Descuento = "";
        public string IVA = "";
        public string IVAR = "";
        public string PorcIva = ""; 
        public string IEPS = "";
        public string PorcIeps = "";
        public string PorcIvaR = "";
        public string IEPSR = "";
        public string PorcIepsR = "";
        public string Articulos = "";
        public string FechaRemision = "";
        public string ACodigo = "";
        public string ArticulosSV = "";
        public string Traslados = "";
        public string TrasladosR = "";

        //variables para la demostración de bitacorización
        StrWrite Str = new StrWrite();

        // variables de control    
        string R = Globales.R;
        string RutaCfdTxt = ConfigurationManager.AppSettings["DirectorioDefault"];

        /// <summary>
        /// The version attribute of the stamp element, used when building the fallback
        /// CadenaOriginal.
        /// </summary>
        public string versionTimbre;
        public void LeeXml(string ruta)
        {
            XmlDocument xmlDoc = new XmlDocument();
            // With the resolver cleared, Load does not fetch DTDs or external entities named in
            // the file.
            xmlDoc.XmlResolver = null;
            xmlDoc.Load(ruta);

            // GetElementsByTagName matches the qualified name literally, so elements written with
            // a different prefix than "cfdi" are not found.
            XmlNodeList nodes = xmlDoc.GetElementsByTagName("cfdi:Comprobante"); // Retrieves a collection of nodes with tagname

            for (int i = 0; i < nodes.Count; i++)
            {
                try
                {
                    // Both spellings are tried, and each try swallows a missing attribute. If both
                    // exist, the capitalized one wins. If neither exists, Version keeps its
                    // previous value (initially ""), and the non-3.2 branch runs.
                    try
                    {
                        Version = nodes[i].Attributes["version"].Value;   
                    }
                      catch (Exception)
                    {
                        
                    }

                    try
                    {
                        Version = nodes[i].Attributes["Version"].Value;   
                    }
                      catch (Exception)
                    {
                        
                    }

                 

                    // Version 3.2 uses lowercase attribute names; any other version value uses the
                    // capitalized ones.
                    if (Version == "3.2")
                    {
                        FechaEmision = nodes[i].Attributes["fecha"].Value;
                        Sello = nodes[i].Attributes["sello"].Value;
                        noCertificado = nodes[i].Attributes["noCertificado"].Value;
                        certificado = nodes[i].Attributes["certificado"].Value;
                        Total = nodes[i].Attributes["total"].Value;
                        // Reading stops at the first missing attribute. For example, a Comprobante
                        // without a serie attribute still updates FechaEmision through Total, but
                        // Serie and Factura stay unchanged because the outer catch swallows the
                        // error.
                        Serie = nodes[i].Attributes["serie"].Value;
                        Factura = nodes[i].Attributes["folio"].Value;
                    }
                    else
                    {
                        FechaEmision = nodes[i].Attributes["Fecha"].Value;
                        Sello = nodes[i].Attributes["Sello"].Value;
                        noCertificado = nodes[i].Attributes["NoCertificado"].Value;
                        certificado = nodes[i].Attributes["Certificado"].Value;
                        Total = nodes[i].Attributes["Total"].Value;
                        Serie = nodes[i].Attributes["Serie"].Value;
                        Factura = nodes[i].Attributes["Folio"].Value;
                    }
                }
                catch (Exception)
                {

                }
            }

            // This loop depends on Version from the Comprobante loop, so that loop must run first.
            nodes = xmlDoc.GetElementsByTagName("cfdi:Emisor"); // Retrieves a collection of nodes with tagname

            for (int i = 0; i < nodes.Count; i++)
            {
                try
                {
                    if (Version == "3.2")
                        RFCEmisor = nodes[i].Attributes["rfc"].Value;
                    else
                        RFCEmisor = nodes[i].Attributes["Rfc"].Value;
                }
                catch (Exception)
                {

                }

                
            }

            nodes = xmlDoc.GetElementsByTagName("cfdi:Receptor"); // Retrieves a collection of nodes with tagname

            for (int i = 0; i < nodes.Count; i++)
            {
                try
                {
                    if (Version == "3.2")
                        RFCReceptor = nodes[i].Attributes["rfc"].Value;
                    else
                        RFCReceptor = nodes[i].Attributes["Rfc"].Value;
                }
                catch (Exception)
                {
                    
                }
            }

            // UUID is read first, so it is still captured when a later stamp attribute is missing.
            nodes = xmlDoc.GetElementsByTagName("tfd:TimbreFiscalDigital"); // Retrieves a collection of nodes with tagname

            for (int i = 0; i < nodes.Count; i++)
            {
                try
                {
                    if (Version == "3.2")
                    {
                        UUID = nodes[i].Attributes["UUID"].Value;
                        FechaTimbrado = nodes[i].Attributes["FechaTimbrado"].Value;
                        noCertificadoSAT = nodes[i].Attributes["noCertificadoSAT"].Value;
                        selloSAT = nodes[i].Attributes["selloSAT"].Value;
                        selloCFD = nodes[i].Attributes["selloCFD"].Value;
                        versionTimbre = nodes[i].Attributes["version"].Value;
                    }
                    else
                    {
                        UUID = nodes[i].Attributes["UUID"].Value;
                        FechaTimbrado = nodes[i].Attributes["FechaTimbrado"].Value;
                        noCertificadoSAT = nodes[i].Attributes["NoCertificadoSAT"].Value;
                        selloSAT = nodes[i].Attributes["SelloSAT"].Value;
                        selloCFD = nodes[i].Attributes["SelloCFD"].Value;
                        versionTimbre = nodes[i].Attributes["Version"].Value;
                    }
                }
                catch (Exception)
                {
                    
                    
                }
            }

            nodes = xmlDoc.GetElementsByTagName("ext:CadenaOriginal"); // Retrieves a collection of nodes with tagname

            for (int i = 0; i < nodes.Count; i++)
            {
                try
                {
                    // InnerXml keeps any markup and entity escapes exactly as written, rather than
                    // the decoded text.
                    CadenaOriginal = nodes[i].InnerXml;
                }
                catch (Exception)
                {
                }
            }

            // Fallback example: versionTimbre "1.1", UUID "U", FechaTimbrado "F", selloCFD "S" and
            // noCertificadoSAT "N" give "||1.1|U|F|S|N||". If no stamp element was found, the null
            // versionTimbre joins as empty text.
            if (CadenaOriginal == "")
            {
                CadenaOriginal = "||" + versionTimbre + "|" + UUID + "|" + FechaTimbrado + "|" + selloCFD + "|" + noCertificadoSAT + "||";
            }
             
        }

        /// <summary>
        /// The file is edited in two passes. First XmlDocument clears each cfdi:Conceptos and
        /// saves; then plain text replacement puts NuevoNodo inside. NuevoNodo is spliced in as raw
        /// text, so it must already be well-formed XML using the document's prefixes.
        /// </summary>
        public void ReemplazaNodos(string Nodo, string Ruta, string NuevoNodo)
        {
            R = RutaCfdTxt + R;

            //Remover el nodo 

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.Load(Ruta);

            foreach (XmlNode node in xmlDoc.GetElementsByTagName("cfdi:Conceptos"))
            {
                // RemoveAll drops the element's attributes as well as its children.
                node.RemoveAll();
            }
            // Saving before the text pass is required, because the string replacements work on the
            // file as it was just saved.
            xmlDoc.Save(Ruta);

            string xmlContents = File.ReadAllText(Ruta);
            xmlContents = xmlContents.Replace("<cfdi:Conceptos>", "");
            // Every opening tag is removed and every closing tag becomes a full element holding
            // NuevoNodo. These replacements only match the saved element when it is written as an
            // opening and closing tag pair.
            xmlContents = xmlContents.Replace("</cfdi:Conceptos>", "<cfdi:Conceptos>" + NuevoNodo + "</cfdi:Conceptos>");
            File.WriteAllText(Ruta, xmlContents);  

        }

        public void LeeXmlCanc(string ruta)
        {

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.Load(ruta);


            // Folios is matched without a prefix, and if several are present, the last one wins. A
            // Folios element without an EstatusUUID child throws, and the exception reaches the
            // caller.
            foreach (XmlNode node in xmlDoc.GetElementsByTagName("Folios"))
            {
                EstatusUUID = node["EstatusUUID"].InnerText;
            }

        }

    }
}
