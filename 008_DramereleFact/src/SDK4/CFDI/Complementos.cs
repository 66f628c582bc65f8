/*
 * Defines complements that each serialize themselves to an XML string under their own schema
 * namespace and a fixed prefix. Every subclass carries an XmlRoot naming its namespace and
 * overrides Prefijo. The shared Serialize method reads that attribute at runtime, binds the prefix
 * to it and runs an XmlSerializer over the concrete type. LeyendasFiscalesLeyenda does not derive
 * from ComplementoSAT and has only an XmlType, so it is serialized only as part of an enclosing
 * object.
 */
namespace Dramerel.eFact.SDK4.CFDI {
    using System.Xml.Serialization;

    /// <summary>
    /// Base de los complementos del SAT que se agregan al comprobante (Comprobante.AgregarComplemento*):
    /// cada uno se serializa con el prefijo y el espacio de nombres de su esquema.
    /// </summary>
    public abstract class ComplementoSAT {
        /// <summary>
        /// The text that Serialize binds to the XmlRoot namespace. It changes only the qualifier
        /// written in the output, not the namespace the elements belong to.
        /// </summary>
        protected abstract string Prefijo { get; }

        public virtual string Serialize() {
            // Looks up the XmlRoot of the runtime subclass, so every subclass needs an XmlRoot
            // with a Namespace. Without one, raiz is null and reading raiz.Namespace on the next
            // line throws.
            XmlRootAttribute raiz = (XmlRootAttribute)System.Attribute.GetCustomAttribute(this.GetType(), typeof(XmlRootAttribute));
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // For Divisas this gives a root written as divisas:Divisas, with xmlns:divisas
            // declared for the divisas namespace, and version="1.0".
            ns.Add(this.Prefijo, raiz.Namespace);
            System.IO.StringWriter writer = new System.IO.StringWriter();
            // Serializing this.GetType() rather than the base type makes the subclass's own
            // XmlRoot and attributes appear. Because the target is a StringWriter, the result
            // starts with an XML declaration that says utf-16.
            new XmlSerializer(this.GetType()).Serialize(writer, this, ns);
            return writer.ToString();
        }
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/divisas", IsNullable=false)]
    public class Divisas : ComplementoSAT {
        protected override string Prefijo { get { return "divisas"; } }
        /// <summary>
        /// The attribute name is the property name as written, so it comes out as lowercase version
        /// here but as Version in ComercioExterior.
        /// </summary>
        [XmlAttribute] public string version { get; set; } = "1.0";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/donat", IsNullable=false)]
    public class Donatarias : ComplementoSAT {
        protected override string Prefijo { get { return "donat"; } }
        [XmlAttribute] public string version { get; set; } = "1.1";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/ComercioExterior11", IsNullable=false)]
    public class ComercioExterior : ComplementoSAT {
        protected override string Prefijo { get { return "cce11"; } }
        [XmlAttribute] public string Version { get; set; } = "1.1";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/detallista", IsNullable=false)]
    public class detallista : ComplementoSAT {
        protected override string Prefijo { get { return "detallista"; } }
        [XmlAttribute] public string documentStructureVersion { get; set; } = "AMC8.1";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/ine", IsNullable=false)]
    public class INE : ComplementoSAT {
        protected override string Prefijo { get { return "ine"; } }
        [XmlAttribute] public string Version { get; set; } = "1.1";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/implocal", IsNullable=false)]
    public class ImpuestosLocales : ComplementoSAT {
        protected override string Prefijo { get { return "implocal"; } }
        [XmlAttribute] public string version { get; set; } = "1.0";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/CartaPorte20", IsNullable=false)]
    public class CartaPorte : ComplementoSAT {
        protected override string Prefijo { get { return "cartaporte20"; } }
        [XmlAttribute] public string Version { get; set; } = "2.0";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/iedu", IsNullable=false)]
    public class instEducativas : ComplementoSAT {
        protected override string Prefijo { get { return "iedu"; } }
        [XmlAttribute] public string version { get; set; } = "1.0";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/terceros", IsNullable=false)]
    public class PorCuentadeTerceros : ComplementoSAT {
        protected override string Prefijo { get { return "terceros"; } }
        [XmlAttribute] public string version { get; set; } = "1.1";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/nomina12", IsNullable=false)]
    public class Nomina : ComplementoSAT {
        protected override string Prefijo { get { return "nomina12"; } }
        [XmlAttribute] public string Version { get; set; } = "1.2";
    }

    [XmlRoot(Namespace="http://www.sat.gob.mx/Pagos20", IsNullable=false)]
    public class Pagos : ComplementoSAT {
        /// <summary>
        /// The prefix pago20 need not match the Pagos20 segment of the namespace; only the binding
        /// declared in Serialize matters.
        /// </summary>
        protected override string Prefijo { get { return "pago20"; } }
        [XmlAttribute] public string Version { get; set; } = "2.0";
    }

    /// <summary>
    /// A null attribute is left out of the XML, so a leyenda with only textoLeyenda set writes just
    /// that one attribute.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/leyendasFiscales")]
    public class LeyendasFiscalesLeyenda {
        [XmlAttribute] public string disposicionFiscal { get; set; }
        [XmlAttribute] public string norma { get; set; }
        [XmlAttribute] public string textoLeyenda { get; set; }
    }
}
