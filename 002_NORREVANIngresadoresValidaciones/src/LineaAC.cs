/*
 * Holds one parsed custody line: its asiento and line numbers plus fourteen fields read from the
 * text columns. The attributes on the fields are checked by Validator.TryValidateObject in
 * CntrlValidacionesAC, where {0} in a message is the Display name and {1} is the StringLength
 * maximum. Rules that depend on other fields, such as the Depositario code, are checked by the
 * controller's own methods, not by these attributes.
 */
using System.ComponentModel.DataAnnotations;

namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa a una Línea de Asiento de Custodia de Sobres de Participantes.
    /// </summary>
    public class LineaAC
    {
        #region Propiedades

        /// <summary>
        /// Set only through the constructor. They have no attributes, so they are not validated and
        /// only tag errors.
        /// </summary>
        public long NuAsiento { get; set; }
        public long NuLinea { get; set; }

        /// <summary>
        /// Must be present and at most 3 characters long. Its value is then checked against the
        /// reference list in ValidarDepositario.
        /// </summary>
        [Display(Name = "Central de Valores o Custodio")]
        [Required(ErrorMessage = "El campo '{0}' es requerido.")]
        [StringLength(3, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string Depositario { get; set; }

        [Display(Name = "Razón social del depositario o custodio")]
        [StringLength(80, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string RazónSocialDepositario { get; set; }

        [Display(Name = "Cuenta de Valores del Cliente")]
        [Required(ErrorMessage = "El campo '{0}' es requerido.")]
        [StringLength(20, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string CuentaValores { get; set; }

        [Display(Name = "Cuenta Interna del Cliente")]
        [Required(ErrorMessage = "El campo '{0}' es requerido.")]
        [StringLength(20, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string CuentaInterna { get; set; }

        /// <summary>
        /// At most one character, so each identification type code in the reference list is a
        /// single character after trimming.
        /// </summary>
        [Display(Name = "Tipo de Identificación")]
        [StringLength(1, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string TipoIdentificación { get; set; }

        [Display(Name = "Número de Identificación del Cliente")]
        [StringLength(25, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string NúmeroIdentificación { get; set; }

        [Display(Name = "Nombre del Cliente")]
        [StringLength(300, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string NombreCliente { get; set; }

        [Display(Name = "Tipo de Cliente")]
        [StringLength(3, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string TipoCliente { get; set; }

        [Display(Name = "Código ISIN")]
        [StringLength(12, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string Isin { get; set; }

        [Display(Name = "Razón Social del Emisor")]
        [StringLength(300, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string RazónSocialEmisor { get; set; }

        /// <summary>
        /// Nullable so that an empty column can be told apart from zero. ValidarPrecioPromedioLiq
        /// requires a value unless the Depositario is BOV.
        /// </summary>
        [Display(Name = "Precio Promedio de Liquidación")]
        public decimal? PrecioPromLiquidacion { get; set; }

        /// <summary>
        /// Required cannot fail on a non-nullable decimal. Empty or non-numeric values are instead
        /// reported by ParseLineaTXT.
        /// </summary>
        [Display(Name = "Valor Facial")]
        [Required(ErrorMessage = "El campo '{0}' es requerido.")]
        public decimal ValorFacial { get; set; }

        [Display(Name = "Valor Contable")]
        [Required(ErrorMessage = "El campo '{0}' es requerido.")]
        public decimal ValorContable { get; set; }

        [Display(Name = "Estado del Instrumento")]
        [Required(ErrorMessage = "El campo '{0}' es requerido.")]
        [StringLength(2, ErrorMessage = "El valor '{0}' no debe ser mayor a {1} caracteres.")]
        public string EstadoInstrumento { get; set; }

        #endregion

        #region Constructores

        /// <summary>
        /// pNuAsiento defaults to -1 when the line is created without an asiento number.
        /// </summary>
        public LineaAC(long pNuLinea, long pNuAsiento = -1)
        {
            NuAsiento = pNuAsiento;
            NuLinea = pNuLinea;
        }

        #endregion
    }
}
