/*
 * Tests the spreadsheet path of the controller. Libro writes a temporary workbook whose first
 * sheet has a header row, with data starting on row 2, and Fila supplies one fifteen-column
 * operation. Each test passes the workbook path to procesarArchivoExcel on a new Controlador and
 * then checks ErroresValidacion, the sorted error list or the XML from generarXML. Controlador and
 * the shared settings come from ArchivoTextoTests through the static using.
 */
using System;
using System.IO;
using System.Linq;
using OfficeOpenXml;
using Xunit;
using static NORREVAN.ROII.Tests.ArchivoTextoTests;

namespace NORREVAN.ROII.Tests
{
    /// <summary>
    /// The .xlsx path: first sheet, a header row, columns A to O.
    /// </summary>
    public class ArchivoExcelTests
    {
        /// <summary>
        /// Only the header row is sized by columnas, so the sheet's width comes from this count
        /// even when the data rows are shorter, as in the ten-column rejection test.
        /// </summary>
        internal static string Libro(int columnas, params object[][] filas)
        {
            string ruta = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xlsx");
            using (var paquete = new ExcelPackage(new FileInfo(ruta)))
            {
                var hoja = paquete.Workbook.Worksheets.Add("Operaciones");
                for (int c = 1; c <= columnas; c++)
                    hoja.Cells[1, c].Value = "Campo " + c;
                for (int f = 0; f < filas.Length; f++)
                    for (int c = 0; c < filas[f].Length; c++)
                    {
                        // Operation f lands on sheet row f + 2 because row 1 is the header, so the
                        // first operation is row 2 and the second is row 3; the error-key test
                        // depends on this.
                        hoja.Cells[f + 2, c + 1].Value = filas[f][c];
                        // Date cells get a day/month/year display format, so the value is stored
                        // as a date rather than as text.
                        if (filas[f][c] is DateTime)
                            hoja.Cells[f + 2, c + 1].Style.Numberformat.Format = "dd/mm/yyyy";
                    }
                paquete.Save();
            }
            return ruta;
        }

        internal static object[] Fila(string codigo, DateTime negociacion)
        {
            // The fifteen values fill columns A to O; the null in column L leaves the name empty,
            // and 1500.25 is the amount the first test reads back as MO_TRANSADO.
            return new object[] { codigo, "1", negociacion, new DateTime(2026, 12, 2), "2", "US0378331005", 1000, 1500.25, 100.5, "3", "3-101-123456", null, "USD", "Custodio X", "Broker Y" };
        }

        [Fact]
        public void LasFilasDeLaPrimeraHojaSonLasOperaciones()
        {
            var cntrl = Controlador();
            cntrl.procesarArchivoExcel(Libro(15, Fila("OP1", new DateTime(2026, 11, 30)), Fila("OP2", new DateTime(2026, 11, 30))));

            Assert.Empty(cntrl.ErroresValidacion);
            var lineas = cntrl.generarXML().SelectNodes("//LINEA_OPERACION");
            Assert.Equal(2, lineas.Count);
            // The double 1500.25 comes out with a point as the decimal separator, and the second
            // line's settlement date is written as yyyy-MM-dd.
            Assert.Equal("1500.25", lineas[0]["MO_TRANSADO"].InnerText);
            Assert.Equal("2026-12-02", lineas[1]["FE_LIQUIDACION"].InnerText);
        }

        [Fact]
        public void LasFaltasSeReportanConLaFilaDeLaHoja()
        {
            var cntrl = Controlador();
            cntrl.procesarArchivoExcel(Libro(15, Fila("OP1", new DateTime(2026, 11, 30)), Fila("OP2", new DateTime(2026, 11, 29))));

            // The second operation's trade date is one day before the cutoff; its single error is
            // keyed "3", the sheet row, and not "2", the operation's position.
            Assert.Equal("3", Assert.Single(cntrl.getListaErroresOrdenada()).Key);
        }

        [Fact]
        public void UnaHojaConMenosColumnasSeRechaza()
        {
            var cntrl = Controlador();
            // A header that is ten columns wide is rejected as a whole-file error under
            // ARCHIVO_KEY, not as an error on a line.
            cntrl.procesarArchivoExcel(Libro(10, new object[] { "OP1", "1" }));

            Assert.Contains(cntrl.ErroresValidacion, e => e.Key == CntrlOperacionesInternacionales.Archivo.ARCHIVO_KEY && e.Value == "El archivo utiliza menos de 15 campos");

            cntrl = Controlador();
            // With zero columns and no rows the sheet has no header and no data, so the expected
            // error is the empty-file message.
            cntrl.procesarArchivoExcel(Libro(0));
            Assert.Contains(cntrl.ErroresValidacion, e => e.Key == CntrlOperacionesInternacionales.Archivo.ARCHIVO_KEY && e.Value == "No se permite cargar archivos sin líneas");
        }
    }
}
