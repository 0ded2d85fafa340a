/*
 * Reads the first worksheet of an .xlsx workbook into OperacionInternacional records, one per data
 * row, and adds problems to the inherited ErroresValidacion list. validarArchivo drives the steps
 * in order: path and extension checks, opening the package, checking for worksheets and enough
 * columns, then reading rows. base.validarArchivo runs last in every case. The sheet is kept in
 * datos, so the column and row readers run only after it is assigned.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using NORREVAN.ROII.CapaDatos.Modelos;
using OfficeOpenXml;

namespace NORREVAN.ROII.CntrlOperacionesInternacionales
{
    public class ArchivoExcel : Archivo
    {
        /// <summary>
        /// Stays null when the package could not be opened or has no worksheets.
        /// </summary>
        private ExcelWorksheet datos;
        public ArchivoExcel(string ruta) : base(ruta)
        {
        }
        public override void validarArchivo()
        {
            if (validarRuta() && validarExtension())
            {
                ExcelPackage pkg = crearPaqueteExcel();
                validarPaquete(pkg);
                // A null package was already reported by crearPaqueteExcel and an empty workbook
                // by validarPaquete, so both cases skip row reading.
                if (pkg != null && pkg.Workbook.Worksheets.Count() > 0) { 
                    datos = pkg.Workbook.Worksheets.First();
                    validarCantidadColumnasXHoja();
                    leerLineas();
                }
            }
            base.validarArchivo();
        }

        protected override void Init()
        {
            this.extension = ".XLSX";
            base.Init();
        }

        private void validarCantidadColumnasXHoja()
        {
            
            // Dimension is null for a worksheet without cells, which leerLineas reports.
            if (datos.Dimension != null && datos.Dimension.End.Column < cantidadColumnas)
            {
                // Example: a last used column of 12 with cantidadColumnas 15 adds one file-level
                // error.
                ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, String.Format("El archivo utiliza menos de {0} campos", cantidadColumnas)));
            }
        }
        private void validarPaquete(ExcelPackage pkg)
        {
            if (pkg != null && pkg.Workbook.Worksheets.Count() == 0)
            {
            ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, "Archivo se encuentra vacío, no tiene worksheets"));
            }
        }

        protected override void leerLineas()
        {            
            if (datos.Dimension == null)
            {
                ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, "No se permite cargar archivos sin líneas"));
                return;
            }
            var start = datos.Dimension.Start;
            var end = datos.Dimension.End;
            bool mostrarLineas = false;

            // Rows are walked from the last used row upward, and the first row of the used range
            // is never read because the loop stops at start.Row. mostrarLineas turns on at the
            // first non-empty row found from the bottom, so trailing blank rows are dropped while
            // blank rows above it are still read. Example: used range 1..10 with data in 2..7
            // skips rows 10, 9 and 8, reads rows 7 down to 2, and never visits row 1.
            for(int i = end.Row; i > start.Row;i--){
                // Past the limit, one more error keyed by the current row is added and the
                // remaining rows are left unread.
                if (ErroresValidacion.Count() > this.cantidadMaximaDeErrores)
                {
                    ErroresValidacion.Add(new KeyValuePair<string, string>(i.ToString(), "Se encontraro demasiados errores en el archivo.  Favor verificar su contenido."));
                    break;
                }
                OperacionInternacional operacionActual = new OperacionInternacional();
                // The blank test spans columns A to P, while values are read only from columns 1
                // to 15.
                if (datos.Cells["A" + i.ToString() + ":P" + i.ToString() + ""].Any(c => c.Value != null) || mostrarLineas )
                {
                    mostrarLineas = true;
                    operacionActual.codigoOperacion = datos.Cells[i,1].Text.Trim();
                    operacionActual.formaLiquidacion = datos.Cells[i,2].Text.Trim();
                    operacionActual.fechaNegociacion = this.isDate(datos.Cells[i,3].Value, datos.Cells[i,3].Style.Numberformat.Format);
                    operacionActual.fechaLiquidacion = this.isDate(datos.Cells[i,4].Value, datos.Cells[i,4].Style.Numberformat.Format);
                    operacionActual.rol = datos.Cells[i, 5].Text.Trim();
                    operacionActual.codigoISIN =datos.Cells[i,6].Text.Trim();
                    // valorFacial becomes an invariant-culture string and stays unset for an empty
                    // cell, while columns 8 and 9 keep whatever object getDecimal returns.
                    if (datos.Cells[i, 7].Value != null)
                    {
                        operacionActual.valorFacial = Convert.ToString(this.getDecimal(datos.Cells[i, 7].Value), CultureInfo.InvariantCulture);
                    }
                    operacionActual.valorTransado = this.getDecimal(datos.Cells[i,8].Value);
                    operacionActual.precio = this.getDecimal(datos.Cells[i,9].Value);
                    operacionActual.tipoIdentificacion = datos.Cells[i,10].Text.Trim();
                    operacionActual.Identificacion = datos.Cells[i,11].Text.Trim();
                    operacionActual.NombreRazonSocial = datos.Cells[i,12].Text.Trim();
                    operacionActual.MonedaLiquidacion = datos.Cells[i,13].Text.Trim();
                    operacionActual.Custodio = datos.Cells[i,14].Text.Trim();
                    operacionActual.Entidad = datos.Cells[i,15].Text.Trim();
                    this.validarAnotacionesXLinea(operacionActual, i);
                    // Lines are keyed by sheet row number, the same number used as the key of row
                    // errors.
                    lineas.Add(i, operacionActual);
                }
            }
            if (lineas.Count() == 0)
            {
                ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, "No se permite cargar archivos sin líneas"));
            }
            base.leerLineas();
        }

        /// <summary>
        /// Numeric cells arrive as double and are converted directly; other values are parsed from
        /// their text with the current culture, and unparseable values such as "abc" are returned
        /// unchanged.
        /// </summary>
        private Object getDecimal(Object valor){
            if(valor != null){
                if (valor is double)
                {
                    return Convert.ToDecimal(valor);
                }
                decimal val;
                if (decimal.TryParse(valor.ToString(), out val))
                {
                    return val;
                }
            }            
            return valor;
        }
        private ExcelPackage crearPaqueteExcel(){
            ExcelPackage pkg = null;
            try{
                pkg = new ExcelPackage(file);
            }catch(Exception){
                this.ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, "El archivo indicado está corrupto, se encuentra abierto en otra aplicación o no corresponde a un archivo xlsx"));
            }
            return pkg;
        }
        /// <summary>
        /// Converts an Excel serial number only when the cell's format contains lowercase d, m and
        /// y. DateTime values pass through, and any other format or a failed conversion returns the
        /// raw value.
        /// </summary>
        private Object isDate(Object obj, string format)
        {
            if (obj != null)
            {
                if (obj is DateTime)
                {
                    return obj;
                }
                else
                {
                    try
                    {
                        if (format.Contains("d") && format.Contains("m") && format.Contains("y"))
                        {
                            return DateTime.FromOADate(Convert.ToDouble(obj));
                        }
                    }
                    catch (Exception)
                    {
                    
                    }
                }
            }
            return obj;
        }
    }
}
