/*
 * Checks an SDK licence by verifying an RSA-SHA256 signature over the licence's RFC, series and
 * folio range. It also encrypts and decrypts text with AES under the fixed key Llave, which
 * Encrypt and Decrypt share. Encrypt writes a fresh random IV followed by the ciphertext, all in
 * Base64, and Decrypt expects exactly that layout.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace Dramerel.eFact.SDK.Comun
{
    /// <summary>
    /// Licencia de uso del SDK. La clave (ClaveLicenciaSDK) es la firma RSA-SHA256, en Base64, de
    /// "RFC|Serie|FolioInicial|FolioFinal" hecha con la llave privada del emisor de licencias;
    /// EsValida la verifica con la llave pública.
    /// </summary>
    public class Licencia
    {
        const string LlavePublica = "mN3EGDemTgiSfo8HoaYsyGojPO+0HhtKdQ2zyq+S4Y5UpsgeFRohvAtonseN2xPt2GNSp9Qy2CxFOIgi8pyqgd2CaUZ1g0lhXaLawsNbTlh2Rqimf7snlQM2G9LMeHnHXIqWv4NiW35roy40VCgZLLFiN7lzoduYnbmctqYON0zf0nAQkVvgb9XaCWx5h8DJYTSg1OcNOgR/anzw+nchNSmekvpt3GX9gQT6DK/CNWV0LN+iFq71jIpd39RlPctH1DINEfvNIj/bJxFHkpmmiV/2B3yzHAZryQIBiyMt2FLx9v/aGI43RHSo8u6qvq1V0piQXmp1l0ONTJ29wKSOBw==";
        /// <summary>
        /// The AES key is the 32-byte SHA-256 digest of a fixed text, so Aes runs with a 256-bit
        /// key.
        /// </summary>
        static readonly byte[] Llave = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes("Dramerel.eFact.SDK.Comun.Licencia"));

        public string RFC { get; set; }
        public string Serie { get; set; }
        public long FolioInicial { get; set; }
        public long FolioFinal { get; set; }
        public string ClaveLicenciaSDK { get; set; }
        public string PACUsuario { get; set; }
        public string PACContraseña { get; set; }

        public bool EsValida()
        {
            // These checks run before any cryptography. A one-folio range such as 500 to 500
            // passes, while 500 to 499 is rejected.
            if (string.IsNullOrEmpty(RFC) || string.IsNullOrEmpty(ClaveLicenciaSDK) || FolioFinal < FolioInicial) return false;
            try
            {
                // Trim lets the key carry surrounding spaces or line breaks. Text that is not
                // Base64 throws FormatException, which is caught below and turned into false.
                byte[] firma = Convert.FromBase64String(ClaveLicenciaSDK.Trim());
                using (var rsa = new RSACryptoServiceProvider())
                {
                    // Exponent bytes 1, 0, 1 are the usual public exponent 65537.
                    rsa.ImportParameters(new RSAParameters { Modulus = Convert.FromBase64String(LlavePublica), Exponent = new byte[] { 1, 0, 1 } });
                    // Only RFC is trimmed and upper-cased, so " abc010101xyz", series "A" and
                    // folios 1 to 500 sign as "ABC010101XYZ|A|1|500". Serie must match the signed
                    // text exactly, and a null Serie leaves the field empty.
                    byte[] datos = Encoding.UTF8.GetBytes(RFC.Trim().ToUpperInvariant() + "|" + Serie + "|" + FolioInicial + "|" + FolioFinal);
                    using (var sha = SHA256.Create())
                        return rsa.VerifyData(datos, sha, firma);
                }
            }
            catch (FormatException) { return false; }
            catch (CryptographicException) { return false; }
        }

        public static string Encrypt(string texto)
        {
            using (var aes = Aes.Create())
            {
                aes.Key = Llave;
                // A new IV is generated on each call, so the same text encrypts differently every
                // time.
                aes.GenerateIV();
                byte[] datos = Encoding.UTF8.GetBytes(texto);
                byte[] cifrado = aes.CreateEncryptor().TransformFinalBlock(datos, 0, datos.Length);
                byte[] salida = new byte[aes.IV.Length + cifrado.Length];
                Buffer.BlockCopy(aes.IV, 0, salida, 0, aes.IV.Length);
                Buffer.BlockCopy(cifrado, 0, salida, aes.IV.Length, cifrado.Length);
                return Convert.ToBase64String(salida);
            }
        }

        public static string Decrypt(string textoCifrado)
        {
            byte[] datos = Convert.FromBase64String(textoCifrado);
            using (var aes = Aes.Create())
            {
                aes.Key = Llave;
                // 16 bytes is the AES block and IV size. The IV sits at the front of the data, and
                // the ciphertext starts at offset 16. Non-Base64 input or a wrong key or padding
                // makes Decrypt throw, because it catches nothing.
                byte[] iv = new byte[16];
                Buffer.BlockCopy(datos, 0, iv, 0, 16);
                aes.IV = iv;
                return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(datos, 16, datos.Length - 16));
            }
        }
    }
}
