namespace Dramerel.eFact.SDK.Comun
{
    using System;
    using Org.BouncyCastle.Crypto;
    using Org.BouncyCastle.Crypto.Parameters;
    using Org.BouncyCastle.Security;

    /// <summary>
    /// Certificado de Sello Digital (CSD) del SAT: el certificado (.cer) y su llave privada (.key).
    /// </summary>
    public class CertificadoSelloDigital
    {
        /// <summary>Certificado (.cer, DER) en Base64.</summary>
        public string DataA { get; set; }

        /// <summary>Llave privada, como XML de RSA cifrado con Utilerias.Crypter.</summary>
        public string DataB { get; set; }

        /// <summary>Número de certificado (20 dígitos) del SAT.</summary>
        public string NumeroSerie { get; set; }

        /// <summary>
        /// Carga el certificado y su llave privada (PKCS#8 DER cifrada, como la entrega el SAT).
        /// </summary>
        public static CertificadoSelloDigital CargarDesdeArchivo(string archivoCer, string archivoKey, string contraseña)
        {
            byte[] cer = System.IO.File.ReadAllBytes(archivoCer);
            var x509 = new System.Security.Cryptography.X509Certificates.X509Certificate2(cer);

            // El SAT codifica el número de certificado como los códigos ASCII de sus dígitos.
            string serieHex = x509.SerialNumber;
            var numero = new System.Text.StringBuilder();
            for (int i = 0; i + 1 < serieHex.Length; i += 2)
                numero.Append((char)Convert.ToByte(serieHex.Substring(i, 2), 16));
            string numeroSerie = System.Text.RegularExpressions.Regex.IsMatch(numero.ToString(), "^[0-9]+$") ? numero.ToString() : serieHex;

            AsymmetricKeyParameter llave;
            try
            {
                llave = PrivateKeyFactory.DecryptKey((contraseña ?? string.Empty).ToCharArray(), System.IO.File.ReadAllBytes(archivoKey));
            }
            catch (Exception ex)
            {
                throw new Exception("No se pudo abrir la llave privada; verifique la contraseña.", ex);
            }
            var rsa = System.Security.Cryptography.RSA.Create();
            rsa.ImportParameters(DotNetUtilities.ToRSAParameters((RsaPrivateCrtKeyParameters)llave));

            return new CertificadoSelloDigital
            {
                DataA = Convert.ToBase64String(cer),
                DataB = Dramerel.eFact.SDK.Utilerias.Crypter.Encrypt(rsa.ToXmlString(true)),
                NumeroSerie = numeroSerie
            };
        }
    }
}
