/*
 * Base for reading an operations file: the constructor stores the path and calls the virtual Init,
 * where subclasses set the extension and limits, and a subclass's validarArchivo chains
 * validarRuta, validarExtension and leerLineas. Problems go into ErroresValidacion keyed by a
 * 1-based line number or ARCHIVO_KEY; operations go into lineas by line number whether they passed
 * validation or not.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.ComponentModel.DataAnnotations;
using NORREVAN.ROII.CapaDatos.Modelos;

namespace NORREVAN.ROII.CntrlOperacionesInternacionales
{
    public class Archivo
    {
        /// <summary>
        /// File-level key; "-1" cannot clash with the 1-based line keys.
        /// </summary>
        public const string ARCHIVO_KEY = "-1";

        public int cantidadColumnas { get; set; }
        public int cantidadMaximaDeErrores { get; set; }
        public List<KeyValuePair<string, string>> ErroresValidacion { get; set; }
        public SortedList<int, OperacionInternacional> lineas { get; set; }
        public string ruta { get; set; }
        public string extension { get; set; }
        protected FileInfo file { get; set; }

        /// <summary>
        /// Init is called from here, so an override runs after subclass field initializers but
        /// before the subclass constructor body.
        /// </summary>
        public Archivo(string ruta)
        {
            this.ruta = ruta;
            Init();
        }

        protected virtual void Init()
        {
            this.ErroresValidacion = new List<KeyValuePair<string, string>>();
            this.lineas = new SortedList<int, OperacionInternacional>();
            this.cantidadMaximaDeErrores = 200;
            this.cantidadColumnas = 15;
        }

        /// <summary>
        /// True only when file ends up set to an existing file; a null or empty ruta returns false
        /// without adding an error.
        /// </summary>
        protected virtual bool validarRuta()
        {
            try
            {
                if (!string.IsNullOrEmpty(this.ruta))
                {
                    this.file = new FileInfo(this.ruta);
                    if (!this.file.Exists)
                    {
                        ErroresValidacion.Add(new KeyValuePair<string,string>(ARCHIVO_KEY, "La ruta de archivo indicada no existe"));
                        this.file = null;
                    }
                }
            }
            catch (Exception e)
            {
                if (e is UnauthorizedAccessException)
                    ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, "Acceso no autorizado a la ruta de archivo indicada"));
                else
                    ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, e.ToString()));
                this.file = null;
            }
            if (this.file != null)
                return true;
            return false;
        }

        /// <summary>
        /// Compares through ToUpper, so .txt matches .TXT; with no file it returns true, leaving a
        /// missing file to validarRuta.
        /// </summary>
        protected virtual bool validarExtension()
        {
            if (this.file != null)
                if (this.file.Exists)
                {
                    if (Path.GetExtension(this.ruta).ToUpper() != extension.ToUpper())
                    {
                        ErroresValidacion.Add(new KeyValuePair<string, string>(ARCHIVO_KEY, string.Format("El archivo no es extensión *{0}", this.extension)));
                        return false;
                    }
                }
            return true;
        }

        public virtual void validarArchivo()
        { }

        protected virtual void leerLineas()
        { }

        /// <summary>
        /// Passing true runs every attribute, not only Required, so one operation can add several
        /// errors, each keyed with numLinea.
        /// </summary>
        protected virtual void validarAnotacionesXLinea(OperacionInternacional op, int numLinea)
        {
            
            ValidationContext validationContext = new ValidationContext(op, null, null);
            List<ValidationResult> results = new List<ValidationResult>();
            if (!Validator.TryValidateObject(op, validationContext, results, true))
            {

                foreach (ValidationResult result in results)
                    ErroresValidacion.Add(new KeyValuePair<string, string>(numLinea.ToString(), result.ErrorMessage));
                
            }
        }
    }
}
