/*
 * Checks the licence gate with a licence whose key the test marks as not the issuer's signature.
 * Every public static SDK4 or SDK3 eFact method that takes a Licencia first must fail with
 * "Licencia Inválida.". EsValida must be false for every key tried.
 */
using System;
using System.Linq;
using System.Reflection;
using Dramerel.eFact.SDK.Comun;
using Xunit;

namespace Dramerel.eFact.Tests
{
    public class LicenciaTests
    {
        // Licencia con RFC de pruebas del SAT, folios válidos y una clave que no es la firma del emisor de licencias.
        static Licencia Licencia() => new Licencia { RFC = "EKU9003173C9", Serie = "A", FolioInicial = 1, FolioFinal = 1000, ClaveLicenciaSDK = Convert.ToBase64String(new byte[256]), PACUsuario = "u", PACContraseña = "p" };

        /// <summary>
        /// Builds a placeholder for each parameter: the licence, empty strings, new receipts and
        /// certificates, default values for value types and null for other references. The assert
        /// passes only if the licence check fails before any of these is used.
        /// </summary>
        static object Argumento(Type t)
        {
            if (t == typeof(Licencia)) return Licencia();
            if (t == typeof(string)) return "";
            if (t == typeof(SDK4.CFDI.Comprobante) || t == typeof(SDK3.CFDI.Comprobante) || t == typeof(CertificadoSelloDigital)) return Activator.CreateInstance(t);
            return t.IsValueType ? Activator.CreateInstance(t) : null;
        }

        [Theory]
        [InlineData(typeof(SDK4.eFact))]
        [InlineData(typeof(SDK3.eFact))]
        public void CadaLlamadaConLicenciaLaRechaza(Type sdk)
        {
            SDK4.eFact.TestMode = true;
            SDK3.eFact.TestMode = true;
            var llamadas = sdk.GetMethods(BindingFlags.Public | BindingFlags.Static)
                .Where(m => m.GetParameters().FirstOrDefault()?.ParameterType == typeof(Licencia) && m.Name != "ValidarLicenciaValidacion").ToList();
            // Requiring at least 30 methods keeps the test from passing when the filter finds few
            // or none.
            Assert.True(llamadas.Count >= 30, llamadas.Count.ToString());
            foreach (var m in llamadas)
            {
                // Reflection wraps whatever the method throws in TargetInvocationException, so the
                // message is read from InnerException.
                var ex = Assert.Throws<TargetInvocationException>(() => m.Invoke(null, m.GetParameters().Select(p => Argumento(p.ParameterType)).ToArray()));
                Assert.True(ex.InnerException.Message == "Licencia Inválida.", m + ": " + ex.InnerException.Message);
            }
        }

        [Fact]
        public void NingunaClaveEsValida()
        {
            var l = Licencia();
            Assert.False(l.EsValida());
            l.ClaveLicenciaSDK = "LICENCIA_SDK_PRUEBAS";
            Assert.False(l.EsValida());
            l.ClaveLicenciaSDK = null;
            Assert.False(l.EsValida());
        }
    }
}
