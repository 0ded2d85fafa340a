/*
 * Reads operations from XML: Init loads the document and header values, then validarArchivo checks
 * path and extension and, if the document loaded, leerLineas turns each LINEA_OPERACION element
 * into an OperacionInternacional, validates it and stores it under its 1-based position in
 * document order. Reading stops once the errors exceed cantidadMaximaDeErrores.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using System.Xml;
using NORREVAN.ROII.CapaDatos.Modelos;

namespace NORREVAN.ROII.CntrlOperacionesInternacionales
{
    /// <summary>
    /// XML file: the header, package and regulated entity are read in Init, before validarRuta
    /// runs. A file that exists but cannot be read that way is a file error.
    /// </summary>
    public class ArchivoXML : Archivo
    {
        /// <summary>
        /// Stays null when loading in Init fails; validarArchivo checks that before leerLineas.
        /// </summary>
        private XDocument xdoc;
        /// <summary>
        /// Set from the first ENCABEZADO, PAQUETE and REGULADO in document order; any step Init
        /// does not reach leaves its fields at 0 or empty.
        /// </summary>
        public int coPeriodicidad;
        public int nuAño;
        public int nuPeriodo;
        public String coRegulado = string.Empty;
        public int coPaquete;
        public int coRol;

        public ArchivoXML(string ruta) : base(ruta)
        { }

        protected override void Init()
        {
            extension = ".XML";
            base.Init();
            // Set after base.Init, which assigns 200.
            this.cantidadMaximaDeErrores = 500;
            XmlReaderSettings settings = new XmlReaderSettings();
            // A document with a DTD throws while loading and lands in the catch below; the null
            // resolver keeps external references from being fetched.
            settings.DtdProcessing = DtdProcessing.Prohibit;
            settings.XmlResolver = null;
            // A missing file is left to validarRuta. Malformed XML, or an ENCABEZADO, PAQUETE or
            // REGULADO that is absent or lacks a child, throws and is reported here.
            try
            {
            using (XmlReader reader = XmlReader.Create(this.ruta, settings))
                this.xdoc = XDocument.Load(reader);
            // XmlConvert.ToInt32 reads culture-independent integer text, so a value such as 1,5 or
            // an empty element throws into the catch; Descendants finds the element at any depth.
            var encabezado = xdoc.Descendants("ENCABEZADO").Select(enc => new { Periodicidad = XmlConvert.ToInt32(enc.Element("PERIODICIDAD").Value), Periodo = XmlConvert.ToInt32(enc.Element("PERIODO").Value), año = XmlConvert.ToInt32(enc.Element("ANIO").Value) }).FirstOrDefault();
            this.coPeriodicidad = encabezado.Periodicidad;
            this.nuAño = encabezado.año;
            this.nuPeriodo = encabezado.Periodo;
            var paquete = xdoc.Descendants("PAQUETE").Select(p => new { Paquete = XmlConvert.ToInt32(p.Element("CO_PAQUETE").Value) }).FirstOrDefault();
            this.coPaquete = paquete.Paquete;
            var regulado = xdoc.Descendants("REGULADO").Select(r => new { coRegulado = r.Element("CO_REGULADO").Value, tipoRegulado = XmlConvert.ToInt32(r.Element("TIPO_REGULADO").Value) }).FirstOrDefault();
            this.coRegulado = regulado.coRegulado;
            this.coRol = regulado.tipoRegulado;
            }
            catch (Exception)
            {
                // Every other failure gets this one message; the exception detail is not kept.
                if (File.Exists(this.ruta))
                    ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, "El archivo indicado está corrupto, se encuentra abierto en otra aplicación o no corresponde a un archivo xml"));
            }
        }

        /// <summary>
        /// The xdoc check keeps leerLineas off a document that failed to load, whose error Init
        /// already added.
        /// </summary>
        public override void validarArchivo()
        {
            if (validarRuta() && validarExtension() && this.xdoc != null)
            {
                this.leerLineas();
            }
            base.validarArchivo();
        }

        protected override void leerLineas()
        {
            int count = 0;
            // Each LINEA_OPERACION needs every element but NO_NOMBRE_RAZON, with XSD dates and
            // decimals, or the conversion throws out of this method; ToList builds all lines
            // before the error limit applies. Local mode shifts a date with a zone offset to local
            // time, which can add a time of day that FechaSinTiempo rejects.
            var operaciones = xdoc.Descendants("LINEA_OPERACION").Select(oper => new CapaDatos.Modelos.OperacionInternacional {
                codigoOperacion         = oper.Element("CO_OPERACION").Value,
                formaLiquidacion        = oper.Element("CO_FORMA_LIQUIDACION").Value,
                fechaNegociacion        = XmlConvert.ToDateTime(oper.Element("FE_NEGOCIACION").Value, XmlDateTimeSerializationMode.Local),
                fechaLiquidacion        = XmlConvert.ToDateTime(oper.Element("FE_LIQUIDACION").Value, XmlDateTimeSerializationMode.Local),
                rol                     = oper.Element("CO_ROL").Value,
                codigoISIN              = oper.Element("CO_ISIN").Value,
                valorFacial             = oper.Element("MO_FACIAL").Value,
                valorTransado           = XmlConvert.ToDecimal(oper.Element("MO_TRANSADO").Value),
                precio                  = XmlConvert.ToDecimal(oper.Element("MO_PRECIO").Value),
                tipoIdentificacion      = oper.Element("CO_TIPO_IDENTIFICACION").Value,
                Identificacion          = oper.Element("NU_IDENTIFICACION").Value,
                MonedaLiquidacion       = oper.Element("CO_MONEDA_LIQUIDACION").Value,
                Custodio                = oper.Element("NO_CUSTODIO").Value,
                Entidad                 = oper.Element("NO_CONTRAPARTE").Value,
                NombreRazonSocial       = (oper.Element("NO_NOMBRE_RAZON") != null) ? oper.Element("NO_NOMBRE_RAZON").Value : string.Empty
            }).ToList();
            
            foreach (OperacionInternacional operacion in operaciones)
            {
                // Same limit check as the text reader, here against 500.
                if (this.ErroresValidacion.Count() > cantidadMaximaDeErrores)
                {
                    this.ErroresValidacion.Add(new KeyValuePair<string, string>((count + 1).ToString(), "Se encontraro demasiados errores en el archivo.  Favor verificar su contenido."));
                    break;
                }
                validarAnotacionesXLinea(operacion,(count + 1));// +1 para dejar que la validación de la cantidad de campos en cero sea la 1 inicial
                this.lineas.Add(count + 1, operacion);
                count++;
            }

            // No LINEA_OPERACION anywhere in the document leaves count at 0.
            if (count == 0)
                this.ErroresValidacion.Add(new KeyValuePair<string, string>(Archivo.ARCHIVO_KEY, "No se permite cargar archivos sin líneas"));
            
            base.leerLineas();
        }
    }
}
