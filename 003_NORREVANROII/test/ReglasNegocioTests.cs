/*
 * Checks the business rules through the text path. Errores runs the given lines through a new
 * controller and flattens the sorted errors into "line: message" strings. Linea rewrites only the
 * identification type, number and name fields of LineaBuena, so each case differs from the valid
 * line in just those fields.
 */
using System.Linq;
using Xunit;
using static NORREVAN.ROII.Tests.ArchivoTextoTests;

namespace NORREVAN.ROII.Tests
{
    /// <summary>
    /// The business rules that the controller applies after the file's own format checks.
    /// </summary>
    public class ReglasNegocioTests
    {
        private static string[] Errores(params string[] lineas)
        {
            var cntrl = Controlador();
            cntrl.procesarArchivoTexto(Archivo(".txt", lineas));
            return cntrl.getListaErroresOrdenada().Select(e => e.Key + ": " + e.Value).ToArray();
        }

        private static string Linea(string tipo, string identificacion, string nombre)
        {
            // The search text matches type 3, its number and the empty name between tabs in
            // LineaBuena; if those fields change there, Replace finds nothing and the line passes
            // through unchanged.
            return LineaBuena.Replace("\t3\t3-101-123456\t\t", "\t" + tipo + "\t" + identificacion + "\t" + nombre + "\t");
        }

        /// <summary>
        /// Each row gives a type, a valid number with the name that type needs, an invalid number
        /// and the format text expected in the error; for type 3, "3-101-12345" fails because its
        /// last group has five digits instead of six.
        /// </summary>
        [Theory]
        [InlineData("0", "1-0234-0567", "", "0-0234-0567", "P-TTTT-AAAA")]
        [InlineData("1", "112345678901", "Ana", "212345678901", "1NNNCCCCCCDV")]
        [InlineData("2", "2-300-123456", "", "2-500-123456", "2-PPP-CCCCCC")]
        [InlineData("3", "3-101-123456", "", "3-101-12345", "3-TTT-CCCCCC")]
        [InlineData("4", "4-000-123456", "", "4-001-123456", "4-000-CCCCCC")]
        [InlineData("5", "512345678901", "Embajada", "5123456789", "5NNNCCCCCCDV")]
        public void CadaTipoDeIdentificacionTieneSuFormato(string tipo, string valida, string nombre, string invalida, string formato)
        {
            Assert.Empty(Errores(Linea(tipo, valida, nombre)));
            // A single line is processed, so every error is keyed "1".
            Assert.Contains(Errores(Linea(tipo, invalida, nombre)), e => e.StartsWith("1: ") && e.Contains("no cumple el formato " + formato));
        }

        [Fact]
        public void ElNombreSeExigeOSeProhibeSegunElTipo()
        {
            // Type 9 needs a name and type 0 forbids one; each message names the type in words.
            Assert.Contains(Errores(Linea("9", "P12345", "")), e => e.Contains("es requerido si el tipo de identificación es: Extranjero No Residente"));
            Assert.Contains(Errores(Linea("0", "1-0234-0567", "Ana")), e => e.Contains("debe permanecer vacío para el tipo de identificación: Persona Física Nacional"));
        }

        [Fact]
        public void LaLiquidacionNoPuedeSerAnteriorALaFechaDeCorte()
        {
            // A settlement one day before the cutoff fails, with the cutoff written as dd-MM-yyyy
            // in the message; a settlement equal to the cutoff passes, so the cutoff date itself
            // is allowed.
            Assert.Contains(Errores(LineaBuena.Replace("2026-12-02", "2026-11-29")), e => e == "1: El campo 'Fecha de liquidación' no puede ser menor que la fecha de corte 30-11-2026");
            Assert.Empty(Errores(LineaBuena.Replace("2026-12-02", "2026-11-30")));
        }

        [Fact]
        public void UnCodigoDeOperacionRepetidoDebeCompartirSusValores()
        {
            var errores = Errores(LineaBuena, LineaBuena, LineaBuena.Replace("Broker Y", "Broker Z"));

            Assert.Equal(new[] { "1", "3" }, errores.Select(e => e.Split(':')[0]).ToArray());
            Assert.All(errores, e => Assert.Contains("Código de Operación 'OP1'", e));
        }
    }
}
