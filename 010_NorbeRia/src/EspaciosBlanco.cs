/*
 * Normalizes whitespace in a string. Both methods trim it, turn CR and LF into spaces, store the
 * result in the shared Resultado field and return it, so each call overwrites the last result.
 */
using System;
using System.Text.RegularExpressions;

namespace NorbeRia
{
    public class EspaciosBlanco : Object
    {
        public string Resultado = "";

        public string QuitaEspaciosBlanco(string Val)
        {
            Resultado = Val.Trim();
            Resultado = Resultado.Replace("\r", " ");
            Resultado = Resultado.Replace("\n", " ");
            Resultado = Resultado.Replace("  ", " ");
            Resultado = Resultado.Replace(Environment.NewLine, " ");
            // Collapses every remaining whitespace run, tabs included, to a single space.
            Resultado = Regex.Replace(Resultado, @"\s+", " ");
            return Resultado;
        }

        public string QuitaEspaciosRepetidos(string Val)
        {
            Resultado = Val.Trim();
            Resultado = Resultado.Replace("\r", " ");
            Resultado = Resultado.Replace("\n", " ");
            // Longest runs are replaced first: seven spaces become two after the six-space pass
            // and one after the two-space pass. Tabs are left as they are.
            Resultado = Resultado.Replace("      ", " ");
            Resultado = Resultado.Replace("     ", " ");
            Resultado = Resultado.Replace("    ", " ");
            Resultado = Resultado.Replace("   ", " ");
            Resultado = Resultado.Replace("  ", " ");
            Resultado = Resultado.Replace(Environment.NewLine, " ");
            return Resultado;
        }
    }
}
