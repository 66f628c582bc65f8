namespace Dramerel.eFact.SDK.Utilerias {
    /// <summary>
    /// Bajo Mono (libgdiplus) el texto dibujado con una familia de PrivateFontCollection sale como cuadros vacíos;
    /// ahí la fuente se agrega a la configuración de fontconfig del proceso y se usa por su nombre.
    /// </summary>
    internal static class FuentePrivada {
        [System.Runtime.InteropServices.DllImport("libfontconfig.so.1")]
        private static extern bool FcConfigAppFontAddFile(System.IntPtr config, string archivo);

        internal static System.Drawing.FontFamily Familia(string archivo, System.Drawing.FontFamily familia) {
            if (System.Type.GetType("Mono.Runtime") == null || !FcConfigAppFontAddFile(System.IntPtr.Zero, archivo)) return familia;
            return new System.Drawing.FontFamily(familia.Name);
        }
    }
}
