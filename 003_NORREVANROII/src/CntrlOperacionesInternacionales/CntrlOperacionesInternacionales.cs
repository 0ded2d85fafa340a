/*
 * Validates a file of international operations and turns its lines into an XML report. A caller
 * sets fechaCorte and MonedasISO, then calls one of the procesarArchivo methods, or
 * inicializarArchivoXML followed by validarArchivoXML. Each path runs the file's own validation,
 * then cross-line business rules, and finally points ErroresValidacion at the file's error list.
 * generarXML then builds the document from the header properties and archivo.lineas. All rule
 * checks add errors straight to archivo.ErroresValidacion, keyed by line number as a string.
 */
using NORREVAN.ROII.CapaDatos.Modelos;
using System.Linq;
using System.Collections.Generic;
using System;
using System.Xml;
using System.Text.RegularExpressions;

namespace NORREVAN.ROII.CntrlOperacionesInternacionales
{
    public class CntrlOperacionesInternacionales
    {
        private DateTime _fechaCorte;
        private string _coEntidad = string.Empty;
        public List<KeyValuePair<string, string>> ErroresValidacion { get; set; }
        public Archivo archivo { get; set; }
        public DateTime fechaCorte
        {
            get
            {
                // Only the date part is returned, so the date rules compare against midnight of
                // the cut-off day whatever time was assigned.
                return _fechaCorte.Date;
            }

            set
            {
                _fechaCorte = value;
            }
        }
        public int periodicidad { get; set; }
        public int periodo { get; set; }
        public String coRegulado { get; set; }
        public String coRol { get; set; }
        public String deRol { get; set; }

        public String coEntidad
        {
            get
            {
                return _coEntidad;
            }

            set
            {
                _coEntidad = value;
            }
        }

        public String coPaquete { get; set; }
        public int cantidadLineas
        {
            get
            {
                if (archivo != null)
                    return archivo.lineas.Count();
                else return 0;
            }
          
        }
        /// <summary>
        /// Must be assigned before validation. validarCodigosMoneda calls Contains on it for every
        /// line with a currency, and that throws when the set is null.
        /// </summary>
        public HashSet<string> MonedasISO { get; set; }

        public CntrlOperacionesInternacionales()
        {            
            Init();
        }

        protected void Init()
        {
            ErroresValidacion = new List<KeyValuePair<string, string>>();
        }

        /// <summary>
        /// Sorts by numeric key so row errors come out in row order. Every key, file-level ones
        /// included, must parse as an int, or int.Parse throws FormatException.
        /// </summary>
        public List<KeyValuePair<string,string>> getListaErroresOrdenada(){
            return ErroresValidacion.OrderBy(x => int.Parse(x.Key)).ToList();
        }

        public void procesarArchivoExcel(string ruta)
        {
            archivo = new ArchivoExcel(ruta);
            validarArchivo(archivo);
            // This is assigned after the business rules have run, and those rules add to the same
            // list, so the file checks and the rules end up in one list.
            ErroresValidacion = archivo.ErroresValidacion;
        }

        public void procesarArchivoTexto(string ruta)
        {
            archivo = new ArchivoTexto(ruta);
            validarArchivo(archivo);
            ErroresValidacion = archivo.ErroresValidacion;
        }

        /// <summary>
        /// Only loads header values from the XML file and does not validate it. validarArchivoXML
        /// must be called afterwards to run the checks and fill ErroresValidacion.
        /// </summary>
        public void inicializarArchivoXML(string ruta)
        {
            archivo = new ArchivoXML(ruta);
            ArchivoXML arch = (ArchivoXML)archivo;
            periodicidad = arch.coPeriodicidad;
            periodo = arch.nuPeriodo;
            coPaquete = arch.coPaquete.ToString();
            coRegulado = arch.coRegulado;
            coRol = arch.coRol.ToString();

        }

        public void validarArchivoXML()
        {
            validarArchivo(archivo);
            ErroresValidacion = archivo.ErroresValidacion;
        }

        /// <summary>
        /// Returns only the root element's markup, so the XML declaration added in generarXML is
        /// left out.
        /// </summary>
        public string generarXMLtoString()
        {
            XmlDocument archivoXML = generarXML();
            return archivoXML.DocumentElement.OuterXml;
            
        }

        /// <summary>
        /// The file's own checks run first, because the rules read the lines and the error count
        /// the file produces.
        /// </summary>
        private void validarArchivo(Archivo arch){
            arch.validarArchivo();
            validarReglasNegocio();
        }

        private void validarReglasNegocio()
        {
            HashSet<OperacionInternacional> lineasUnicas = new HashSet<OperacionInternacional>();
            List<KeyValuePair<string,int>> primerasLineasDiferentes = new List<KeyValuePair<string, int>>();
            // The rules are skipped entirely when the file already has more errors than the limit
            // allows.
            if(archivo.ErroresValidacion.Count() <= archivo.cantidadMaximaDeErrores){
            foreach (var linea in this.archivo.lineas)
            {
                // Each distinct line with a non-empty code is recorded once, with its row number.
                // Distinctness comes from OperacionInternacional's equality. Example: rows 5 and 6
                // with code A that compare equal give one entry. If they differ, both are
                // recorded, and validarCodigoOperacion flags both rows.
                if (!lineasUnicas.Contains(linea.Value) && !String.IsNullOrEmpty(linea.Value.codigoOperacion))
                {
                    lineasUnicas.Add(linea.Value);
                    primerasLineasDiferentes.Add(new KeyValuePair<string, int>(linea.Value.codigoOperacion,linea.Key));
                }
                this.validarFechaNegociacion(linea.Value, linea.Key);
                this.validarFechaLiquidacion(linea.Value, linea.Key);
                this.validarIdentificacion(linea.Value, linea.Key);
                this.validarCodigosMoneda(linea.Value,linea.Key);
            }
            this.validarCodigoOperacion(primerasLineasDiferentes);
            }
        }

        private void validarCodigosMoneda(OperacionInternacional op, int numLinea)
        {
            // An empty currency is not checked here; any other value must appear in MonedasISO
            // exactly as written.
            if (!String.IsNullOrEmpty(op.MonedaLiquidacion) && !MonedasISO.Contains(op.MonedaLiquidacion))
            {
                this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' reporta un código de moneda ({1}) que no pertenece a la norma ISO 4217", "Moneda de liquidación", op.MonedaLiquidacion)));
            }
        }

        private void validarCodigoEntidad(OperacionInternacional op, int numLinea)
        {            
            if (String.IsNullOrEmpty(this.coEntidad))
            {
                this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("No existe un Código de Entidad SINPE asignado a su entidad {0} ({1})", this.coRegulado, this.deRol)));
            }
        }

        private void validarFechaNegociacion(OperacionInternacional op, int numLinea)
        {
            // Only DateTime values are checked, so raw values left by the reader pass silently.
            // Equals is exact, so a date carrying a time of day differs from the date-only
            // fechaCorte.
            if (op.fechaNegociacion is DateTime && !op.fechaNegociacion.Equals(this.fechaCorte))
            {
                this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' debe ser igual a la fecha de corte {1}", "Fecha de negociación", this.fechaCorte.ToString("dd-MM-yyyy"))));
            }
        }

        private void validarFechaLiquidacion(OperacionInternacional op, int numLinea)
        {
            // A settlement date equal to the cut-off passes; only earlier dates are errors.
            if (op.fechaLiquidacion is DateTime && (DateTime)op.fechaLiquidacion < this.fechaCorte )
            {
                this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' no puede ser menor que la fecha de corte {1}", "Fecha de liquidación", this.fechaCorte.ToString("dd-MM-yyyy"))));
            }
        }

        private void validarIdentificacion(OperacionInternacional op, int numLinea)
        {
            // Types 0, 2, 3 and 4 need their ID pattern and an empty name. Types 1 and 5 need
            // their pattern and a name. Type 9 needs only a name. Any other type code gets no
            // check at all. Example: type 0 with "1-2345-6789" matches, but "0-2345-6789" fails
            // because the first digit must be 1 to 9.
            switch (op.tipoIdentificacion)
            {
                case "0":
                    if (!this.validarExpRegular("^[123456789]-\\d{4}-\\d{4}$", op.Identificacion))
                    {
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' de {1} no cumple el formato P-TTTT-AAAA", "Número de identificación", "Persona Física Nacional")));
                    }
                    this.validarNulidadNombreRazonSocial(op, numLinea, "Persona Física Nacional");
                    break;
                case "1":
                    // Twelve digits with no separators, the first being 1.
                    if (!this.validarExpRegular("^1\\d{3}\\d{6}\\d{2}$", op.Identificacion))
                    {
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' de {1} no cumple el formato 1NNNCCCCCCDV", "Número de identificación", "Persona Física Residente")));
                    }
                    this.validarExistenciaNombreRazonSocial(op, numLinea, "Persona Física Residente");
                    break;
                case "2":
                    // Only the middle groups 100, 200, 300 and 400 are accepted.
                    if (!this.validarExpRegular("^2-(100|200|300|400)-\\d{6}$", op.Identificacion))
                    {
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' de {1} no cumple el formato 2-PPP-CCCCCC", "Número de identificación", "Gobierno")));
                    }
                    this.validarNulidadNombreRazonSocial(op, numLinea, "Gobierno");
                    break;
                case "3":
                    if (!this.validarExpRegular("^3-\\d{3}-\\d{6}$", op.Identificacion))
                    {
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' de {1} no cumple el formato 3-TTT-CCCCCC", "Número de identificación", "Persona Jurídica")));
                    }
                    this.validarNulidadNombreRazonSocial(op, numLinea, "Persona Jurídica");
                    break;
                case "4":
                    if (!this.validarExpRegular("^4-000-\\d{6}$", op.Identificacion))
                    {
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' de {1} no cumple el formato 4-000-CCCCCC", "Número de identificación", "Institución Autónoma")));
                    }
                    this.validarNulidadNombreRazonSocial(op, numLinea, "Institución Autónoma");
                    break;
                case "5":
                    if (!this.validarExpRegular("^5\\d{3}\\d{6}\\d{2}$", op.Identificacion))
                    {
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' de {1} no cumple el formato 5NNNCCCCCCDV", "Número de identificación", "Diplomático")));
                    }
                    this.validarExistenciaNombreRazonSocial(op, numLinea, "Diplomático");
                    break;
                case "9":
                    this.validarExistenciaNombreRazonSocial(op, numLinea, "Extranjero No Residente");
                    break;
            }
        }
        private void validarExistenciaNombreRazonSocial(OperacionInternacional op, int numLinea, string descTipoCedula)
        {
            if (String.IsNullOrEmpty(op.NombreRazonSocial))
            {
                this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' es requerido si el tipo de identificación es: {1}", "Nombre o razón social", descTipoCedula)));
            }
        }

        private void validarNulidadNombreRazonSocial(OperacionInternacional op, int numLinea, string descTipoCedula)
        {
            if (!String.IsNullOrEmpty(op.NombreRazonSocial))
            {
                this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), String.Format("El campo '{0}' debe permanecer vacío para el tipo de identificación: {1}", "Nombre o razón social", descTipoCedula)));
            }
        }

        /// <summary>
        /// Every pattern carries its own ^ and $ anchors, so the whole value has to match, not just
        /// a substring.
        /// </summary>
        private bool validarExpRegular(string patron, string valor)
        {
            return Regex.Match(valor, patron).Success;
        }

        /// <summary>
        /// Groups the recorded (code, row) pairs by code. A code with more than one entry means
        /// lines that differ share it, and every row in that group gets an error keyed by its own
        /// row number.
        /// </summary>
        private void validarCodigoOperacion(List<KeyValuePair<string,int>> primerasLineasDiferentes)
        {
            var grupos = from p in primerasLineasDiferentes
                            group p by p.Key into newGroup
                            select newGroup;
            foreach (var g in grupos){
                if(g.Count() > 1){
                    foreach(var op in g){
                        this.archivo.ErroresValidacion.Add(new KeyValuePair<string, string>(op.Value.ToString(), String.Format("Esta línea no comparte los mismos valores en los campos #2,3,4,5,6,9,13,14,15.  Verifique todas las operaciones con Código de Operación '{0}' ",op.Key)));
                    }
                }
            }
        }

        /// <summary>
        /// Builds the declaration and a root OPERACIONES_INTERNACIONALES element. The root holds
        /// ENCABEZADO and then REGULADO, with PAQUETE nested in REGULADO and one LINEA_OPERACION
        /// per line. The header values come from the properties set by inicializarArchivoXML and
        /// from fechaCorte.
        /// </summary>
        public XmlDocument generarXML()
        {
            XmlDocument xmlDoc = new XmlDocument();
            XmlProcessingInstruction xmlpi = xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'");
            xmlDoc.AppendChild(xmlpi);
            XmlNode root = xmlDoc.CreateNode(XmlNodeType.Element, "OPERACIONES_INTERNACIONALES", "");
            
            XmlNode encabezado = generaEncabezadoXML(xmlDoc);
            root.AppendChild(encabezado);

            XmlNode regulado = generaReguladoXML(xmlDoc);
            XmlNode paquete = generarPaqueteXML(xmlDoc);
            regulado.AppendChild(paquete);
            root.AppendChild(regulado);
            xmlDoc.AppendChild(root);
            return xmlDoc;   
        }

        private XmlNode generaEncabezadoXML(XmlDocument xmlDoc)
        {
            XmlNode encabezado = xmlDoc.CreateNode(XmlNodeType.Element, "ENCABEZADO", "");
            encabezado.AppendChild(crearElementoConInnerText("PERIODICIDAD", this.periodicidad.ToString(), xmlDoc));
            encabezado.AppendChild(crearElementoConInnerText("PERIODO", this.periodo.ToString(), xmlDoc));
            // The year comes from fechaCorte, so it has to be set before generating.
            encabezado.AppendChild(crearElementoConInnerText("ANIO", this.fechaCorte.Year.ToString(), xmlDoc));
            XmlNode encargado = xmlDoc.CreateNode(XmlNodeType.Element, "ENCARGADO", "");
            encargado.AppendChild(crearElementoConInnerText("CO_REGULADO", this.coRegulado, xmlDoc));
            encargado.AppendChild(crearElementoConInnerText("TIPO_REGULADO", this.coRol, xmlDoc));
            encabezado.AppendChild(encargado);
            return encabezado;
        }

        private XmlNode generaReguladoXML(XmlDocument xmlDoc)
        {
            XmlNode regulado = xmlDoc.CreateNode(XmlNodeType.Element, "REGULADO", "");
            // CO_REGULADO and TIPO_REGULADO are repeated here; they were already written under
            // ENCARGADO in the header.
            regulado.AppendChild(crearElementoConInnerText("CO_REGULADO", this.coRegulado, xmlDoc));
            regulado.AppendChild(crearElementoConInnerText("TIPO_REGULADO", this.coRol, xmlDoc));
            return regulado;
        }

        private XmlNode generarPaqueteXML(XmlDocument xmlDoc)
        {
            XmlNode paquete = xmlDoc.CreateNode(XmlNodeType.Element, "PAQUETE", "");
            paquete.AppendChild(crearElementoConInnerText("CO_PAQUETE", this.coPaquete, xmlDoc));
            llenarLineasXML(ref paquete);
            return paquete;
        }

        private void llenarLineasXML(ref XmlNode paquete)
        {
            // Lines are written in the order archivo.lineas enumerates them.
            foreach (var linea in this.archivo.lineas.Values)
            {
                paquete.AppendChild(generarLineaXML(paquete.OwnerDocument,linea));
            }

        }

        private XmlNode generarLineaXML(XmlDocument xmlDoc, OperacionInternacional operacion)
        {
            XmlNode lineaOperacion = xmlDoc.CreateNode(XmlNodeType.Element, "LINEA_OPERACION", "");
            lineaOperacion.AppendChild(crearElementoConInnerText("CO_OPERACION", operacion.codigoOperacion, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("CO_FORMA_LIQUIDACION", operacion.formaLiquidacion, xmlDoc));
            // These casts require both dates to hold DateTime, and valorTransado and precio to
            // hold decimal. Any other value throws, so every line's conversions must have
            // succeeded.
            lineaOperacion.AppendChild(crearElementoConInnerText("FE_NEGOCIACION", ((DateTime)operacion.fechaNegociacion).ToString("yyyy-MM-dd"), xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("FE_LIQUIDACION", ((DateTime)operacion.fechaLiquidacion).ToString("yyyy-MM-dd"), xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("CO_ROL", operacion.rol, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("CO_ISIN", operacion.codigoISIN, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("MO_FACIAL", operacion.valorFacial, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("MO_TRANSADO", XmlConvert.ToString((decimal)operacion.valorTransado), xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("MO_PRECIO", XmlConvert.ToString((decimal)operacion.precio), xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("CO_TIPO_IDENTIFICACION", operacion.tipoIdentificacion, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("NU_IDENTIFICACION", operacion.Identificacion, xmlDoc));
            // The name element is omitted when empty, so lines of the ID types that require a
            // blank name carry no NO_NOMBRE_RAZON.
            if (!String.IsNullOrEmpty(operacion.NombreRazonSocial))
            {
                lineaOperacion.AppendChild(crearElementoConInnerText("NO_NOMBRE_RAZON", operacion.NombreRazonSocial, xmlDoc));
            }
            lineaOperacion.AppendChild(crearElementoConInnerText("CO_MONEDA_LIQUIDACION", operacion.MonedaLiquidacion, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("NO_CUSTODIO", operacion.Custodio, xmlDoc));
            lineaOperacion.AppendChild(crearElementoConInnerText("NO_CONTRAPARTE", operacion.Entidad, xmlDoc));
            return lineaOperacion;
        }

        /// <summary>
        /// The value is set through a text node's InnerText, so characters such as &lt; and &amp;
        /// are escaped when the document is written.
        /// </summary>
        private XmlNode crearElementoConInnerText(string nombreElemento, string innerText, XmlDocument xmlDoc)
        {
            XmlNode element = xmlDoc.CreateNode(XmlNodeType.Element, nombreElemento, "");
            XmlNode text = xmlDoc.CreateNode(XmlNodeType.Text, nombreElemento, "");
            text.InnerText = innerText;
            element.AppendChild(text);
            return element;
        }

    }
}
