namespace Dramerel.eFact.SDK.Utilerias {
    /// <summary>
    /// Cifra y descifra los datos sensibles que el SDK guarda en memoria (la llave privada del CSD).
    /// </summary>
    public static class Crypter {
        public static string Encrypt(string texto) {
            return Dramerel.eFact.SDK.Comun.Licencia.Encrypt(texto);
        }

        public static string Decrypt(string textoCifrado) {
            return Dramerel.eFact.SDK.Comun.Licencia.Decrypt(textoCifrado);
        }
    }
}
