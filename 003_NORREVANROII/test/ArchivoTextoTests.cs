/*
 * Tests the tab-separated text path and the XML path. Controlador builds a controller with a
 * cutoff date, a set of allowed currencies, a period and the package identifiers, and Archivo
 * writes lines to a temporary file. Each test processes one file and checks ErroresValidacion, the
 * error list from getListaErroresOrdenada keyed by 1-based line, or the document from generarXML.
 * The other test classes reuse LineaBuena, Controlador and Archivo through a static using.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using NORREVAN.ROII.CntrlOperacionesInternacionales;
using Xunit;

namespace NORREVAN.ROII.Tests
{
    public class ArchivoTextoTests
    {
        /// <summary>
        /// The fifteen tab-separated fields make a line that passes every check; the twelfth field,
        /// the name, is empty, which identification type 3 allows.
        /// </summary>
        internal const string LineaBuena = "OP1\t1\t2026-11-30\t2026-12-02\t1\tUS0378331005\t1000\t1500\t100\t3\t3-101-123456\t\tUSD\tCustodio X\tBroker Y";

        /// <summary>
        /// Each test builds its own controller. The assertions depend on these settings: the cutoff
        /// bounds trade and settlement dates, only USD and CRC are accepted currencies, and
        /// coRegulado and coPaquete appear in the XML.
        /// </summary>
        internal static CntrlOperacionesInternacionales.CntrlOperacionesInternacionales Controlador()
        {
            return new CntrlOperacionesInternacionales.CntrlOperacionesInternacionales
            {
                fechaCorte = new DateTime(2026, 11, 30),
                MonedasISO = new HashSet<string> { "USD", "CRC" },
                periodicidad = 3,
                periodo = 11,
                coPaquete = "8",
                coRegulado = "SAFI01",
                coRol = "5"
            };
        }

        internal static string Archivo(string extension, params string[] lineas)
        {
            string ruta = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + extension);
            File.WriteAllLines(ruta, lineas);
            return ruta;
        }

        [Fact]
        public void ArchivoValidoGeneraElXmlDelPaquete()
        {
            var cntrl = Controlador();
            // The second line uses a comma in "1000,5" for the facial amount; the XML shows
            // "1000.5", so a comma is accepted as the separator and written out with a point.
            cntrl.procesarArchivoTexto(Archivo(".txt", LineaBuena, LineaBuena.Replace("OP1", "OP2").Replace("\t1000\t", "\t1000,5\t")));

            Assert.Empty(cntrl.ErroresValidacion);
            Assert.Equal(2, cntrl.cantidadLineas);
            var xml = cntrl.generarXML();
            // ANIO matches the year of fechaCorte in the header, and the regulated entity and
            // package codes come from the controller's settings.
            Assert.Equal("2026", xml.SelectSingleNode("OPERACIONES_INTERNACIONALES/ENCABEZADO/ANIO").InnerText);
            Assert.Equal("SAFI01", xml.SelectSingleNode("OPERACIONES_INTERNACIONALES/REGULADO/CO_REGULADO").InnerText);
            Assert.Equal("8", xml.SelectSingleNode("OPERACIONES_INTERNACIONALES/REGULADO/PAQUETE/CO_PAQUETE").InnerText);
            var lineas = xml.SelectNodes("OPERACIONES_INTERNACIONALES/REGULADO/PAQUETE/LINEA_OPERACION");
            Assert.Equal(2, lineas.Count);
            Assert.Equal("2026-11-30", lineas[0]["FE_NEGOCIACION"].InnerText);
            Assert.Equal("1500", lineas[0]["MO_TRANSADO"].InnerText);
            Assert.Equal("1000.5", lineas[1]["MO_FACIAL"].InnerText);
            // An empty name field produces no NO_NOMBRE_RAZON element at all, not an empty
            // element.
            Assert.Null(lineas[0]["NO_NOMBRE_RAZON"]);
        }

        [Fact]
        public void CadaFaltaSeReportaEnSuLinea()
        {
            var cntrl = Controlador();
            // Each line after the first breaks exactly one rule, so each error can be tied to its
            // 1-based line number.
            cntrl.procesarArchivoTexto(Archivo(".txt",
                LineaBuena,
                LineaBuena.Replace("OP1\t1\t2026-11-30", "OP2\t1\t2026-11-29"),
                LineaBuena.Replace("OP1", "OP3").Replace("USD", "XYZ"),
                "OP4\t1\t2026-11-30",
                LineaBuena.Replace("OP1", "OP5").Replace("\t1000\t", "\t1,12345\t")));

            var errores = cntrl.getListaErroresOrdenada();
            Assert.Contains(errores, e => e.Key == "2" && e.Value.Contains("fecha de corte"));
            Assert.Contains(errores, e => e.Key == "3" && e.Value.Contains("ISO 4217"));
            Assert.Contains(errores, e => e.Key == "4" && e.Value.Contains("cantidad de campos"));
            Assert.Contains(errores, e => e.Key == "5" && e.Value.Contains("la parte decimal hasta 4 dígitos"));
            // The good first line reports nothing while the later lines fail, so the checks are
            // done line by line.
            Assert.DoesNotContain(errores, e => e.Key == "1");
        }

        [Fact]
        public void UnArchivoQueNoExisteEsUnErrorDelArchivo()
        {
            var cntrl = Controlador();
            cntrl.procesarArchivoTexto(Path.Combine(Path.GetTempPath(), "no-existe.txt"));

            // A missing file gives exactly one error, under ARCHIVO_KEY, instead of throwing an
            // exception.
            Assert.Equal(CntrlOperacionesInternacionales.Archivo.ARCHIVO_KEY, Assert.Single(cntrl.ErroresValidacion).Key);
        }

        [Fact]
        public void UnArchivoXmlQueNoSePuedeLeerEsUnErrorDelArchivo()
        {
            // The three cases are a missing file, truncated XML, and well-formed XML whose
            // REGULADO element is empty.
            foreach (string ruta in new[] { Path.Combine(Path.GetTempPath(), "no-existe.xml"), Archivo(".xml", "<OPERACIONES_INTERNACIONALES>"),
                                            Archivo(".xml", "<OPERACIONES_INTERNACIONALES><REGULADO /></OPERACIONES_INTERNACIONALES>") })
            {
                var cntrl = Controlador();
                cntrl.inicializarArchivoXML(ruta);
                // The file is loaded first and then validated; the test checks for the file-level
                // error only after both calls.
                cntrl.validarArchivoXML();

                Assert.Contains(cntrl.ErroresValidacion, e => e.Key == CntrlOperacionesInternacionales.Archivo.ARCHIVO_KEY);
            }
        }
    }
}
