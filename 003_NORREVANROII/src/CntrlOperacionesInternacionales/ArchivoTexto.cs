/*
 * Reads a tab-separated .TXT file: once path and extension pass, leerLineas splits each non-blank
 * line into fields, requires exactly cantidadColumnas of them, maps them by position onto an
 * OperacionInternacional and validates it. Dates and amounts are parsed with the current culture.
 * Text that does not parse is stored unchanged, and Fecha and Decimal on the model reject it in
 * the date, valorTransado and precio fields. Reading stops once the errors exceed
 * cantidadMaximaDeErrores.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.IO;

namespace NORREVAN.ROII.CntrlOperacionesInternacionales
{
    public class ArchivoTexto : Archivo
    {
        public ArchivoTexto(string ruta) : base(ruta)
        {
        }
        /// <summary>
        /// The &amp;&amp; skips validarExtension when the path fails, and leerLineas needs both
        /// checks to pass because it opens file.
        /// </summary>
        public override void validarArchivo()
        {
            if (validarRuta() && validarExtension())
            {
                this.leerLineas();
            }
            base.validarArchivo();
        }

        protected override void Init()
        {
            extension = ".TXT";
            base.Init();
        }

        protected override void leerLineas()
        {
            StreamReader sr = file.OpenText();
            // counter counts every physical line from 0, blank ones included, so counter + 1
            // matches the line number shown in an editor.
            int counter = 0;
            while(!sr.EndOfStream)
            {
                string st = sr.ReadLine();
                SortedList<int,string> campos = new SortedList<int,string>();
                
                // Checked before each line: with the default 200, once 201 or more errors exist
                // the next line is not read and the overflow message takes its number instead.
                if (this.ErroresValidacion.Count() > cantidadMaximaDeErrores)
                {
                    this.ErroresValidacion.Add(new KeyValuePair<string,string>((counter + 1).ToString(), "Se encontraro demasiados errores en el archivo.  Favor verificar su contenido."));
                    break;
                }
                // Trim makes a line of spaces or tabs blank; it is skipped yet still counted.
                if (!string.IsNullOrEmpty(st.Trim()))
                {
                    // A wrong count adds one error and drops the line, so it never reaches the
                    // attribute checks or lineas.
                    if (this.cuenteNcolumnas(st, ref campos) != this.cantidadColumnas)
                    {
                        this.ErroresValidacion.Add(new KeyValuePair<string,string>((counter + 1).ToString(), string.Format("La cantidad de campos en esta línea es diferente de {0}.",this.cantidadColumnas)));
                    }
                    else
                    {
                        // Valid or not, the operation is stored after its errors are recorded;
                        // line keys are unique because counter only grows.
                        CapaDatos.Modelos.OperacionInternacional op = getOperacion(campos);
                        this.validarAnotacionesXLinea(op, counter + 1);
                        this.lineas.Add(counter + 1, op);
                    }
                }
                counter++;
            }
            sr.Close();

            // Every non-blank line adds an operation or an error, so neither means the file has
            // only blank lines, or none.
            if (this.lineas.Count == 0 && this.ErroresValidacion.Count == 0)
                this.ErroresValidacion.Add(new KeyValuePair<string, string>(Archivo.ARCHIVO_KEY, "No se permite cargar archivos sin líneas"));
            
            base.leerLineas();
        }

        /// <summary>
        /// Only lines with exactly cantidadColumnas fields get here, so with the default 15 every
        /// index the switch reads exists.
        /// </summary>
        private CapaDatos.Modelos.OperacionInternacional getOperacion(SortedList<int, string> campos)
        {
            CapaDatos.Modelos.OperacionInternacional operacion = new CapaDatos.Modelos.OperacionInternacional();
            foreach(KeyValuePair<int, string> campo in campos)
            {
                switch (campo.Key)
                {
                    case 0:
                        operacion.codigoOperacion = campos[0];
                        break;
                    case 1:
                        operacion.formaLiquidacion = campos[1];
                        break;
                    case 2:
                        operacion.fechaNegociacion = getDate(campos[2]);
                        break;
                    case 3:
                        operacion.fechaLiquidacion = getDate(campos[3]);
                        break;
                    case 4:
                        operacion.rol = campos[4];
                        break;
                    case 5:
                        operacion.codigoISIN = campos[5];
                        break;
                    case 6:
                        // Parsed and converted back to culture-invariant text, as the XML holds
                        // it, so the scale check sees the parsed decimal; unparsed text stays as is.
                        operacion.valorFacial = Convert.ToString(getDecimal(campos[6]), CultureInfo.InvariantCulture);
                        break;
                    case 7:
                        operacion.valorTransado = getDecimal(campos[7]);
                        break;
                    case 8:
                        operacion.precio = getDecimal(campos[8]);
                        break;
                    case 9:
                        operacion.tipoIdentificacion = campos[9];
                        break;
                    case 10:
                        operacion.Identificacion = campos[10];
                        break;
                    case 11:
                        operacion.NombreRazonSocial = campos[11];
                        break;
                    case 12:
                        operacion.MonedaLiquidacion = campos[12];
                        break;
                    case 13:
                        operacion.Custodio = campos[13];
                        break;
                    case 14:
                        operacion.Entidad = campos[14];
                        break;
                }
            }
            return operacion;
        }


        /// <summary>
        /// Uses the current culture, so day and month order depends on the machine's regional
        /// settings; text that fails is returned as a string.
        /// </summary>
        private object getDate(string hilera)
        {
            DateTime s;
            if (DateTime.TryParse(hilera, out s))
                return s;
            return hilera;
        }

        /// <summary>
        /// Separators are read by the current culture with NumberStyles.Number, so the same file
        /// can parse differently under other regional settings; text that fails is returned as a
        /// string.
        /// </summary>
        private object getDecimal(string hilera)
        {
            decimal s;
            if (decimal.TryParse(hilera, out s))
                return s;
            return hilera;
        }

        /// <summary>
        /// Fills campos with keys 0, 1, 2 and so on and returns how many it added: a, two tabs, b
        /// gives a, an empty field and b, three in all, while a trailing tab adds no empty field,
        /// so a, tab, b, tab gives two.
        /// </summary>
        private int cuenteNcolumnas(string linea, ref SortedList<int, string> campos)
        {
            int carIndice = 0;
            int cardinalidad = 0;
            string token = string.Empty;
            while (carIndice < linea.Length)
            {
                token = getNextToken(linea, ref carIndice);
                campos.Add(cardinalidad, token);
                cardinalidad++;
            }
            return cardinalidad;
        }

        /// <summary>
        /// Returns the text from indice to the next tab and moves indice past that tab, or to the
        /// end when no tab remains.
        /// </summary>
        private string getNextToken(string hilera, ref int indice)
        {
            string tmpStr = hilera.Substring(indice);
            int pos = tmpStr.IndexOf('\t');
            if (pos < 0)
            {
                indice += tmpStr.Length;
                return tmpStr;
            }
            else
            {
                int largo = pos + 1;
                string ans = string.Empty;
                if (largo > 0)
                {
                    ans = tmpStr.Substring(0, largo - 1);
                    indice += largo;
                }
                return ans;
            }
        }
    }
}
