/*
 * Models one operation read from a text or XML file and carries its validation rules, whose
 * Spanish messages put the Display name in {0} and limits in {1} and {2}. The dates, valorTransado
 * and precio are typed object: the text reader stores a parsed value there or, when parsing fails,
 * the raw string, which Fecha and Decimal then reject. Equals and GetHashCode use the code,
 * settlement form, dates, role, ISIN, precio, currency, custodian and counterparty, and ignore
 * valorFacial, valorTransado, tipoIdentificacion, Identificacion and NombreRazonSocial.
 */
using System;
using System.ComponentModel.DataAnnotations;
using NORREVAN.ROII.CapaDatos.DataAnnotations;

namespace NORREVAN.ROII.CapaDatos.Modelos
{
    public class OperacionInternacional
    {
        /// <summary>
        /// Required fails null, empty and, by default, whitespace-only text; a failing Required
        /// hides the other rules on the same property.
        /// </summary>
        [Display(Name = "Código de operación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [StringLength(30, ErrorMessage = "El campo '{0}' debe tener una logitud máxima {1} caracteres")]
        public string codigoOperacion { get; set; }

        /// <summary>
        /// The pattern admits exactly one character, 1 or 2; rol uses the same rule.
        /// </summary>
        [Display(Name = "Forma de liquidación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [RegularExpression("^[1-2]$", ErrorMessage = "El campo '{0}' no tiene un valor permitido")]
        public string formaLiquidacion { get; set; }

        /// <summary>
        /// An XML date with a time, or a text date that parses with one, passes Fecha but fails
        /// FechaSinTiempo.
        /// </summary>
        [Display(Name = "Fecha de negociación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [Fecha(ErrorMessage = "El campo '{0}' no corresponde a un formato fecha")]
        [FechaSinTiempo(ErrorMessage = "El campo '{0}' no debe incluir el tiempo (hora, minutos, etc)")]
        public Object fechaNegociacion { get; set; }

        [Display(Name = "Fecha de liquidación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [Fecha(ErrorMessage = "El campo '{0}' no corresponde a un formato fecha")]
        [FechaSinTiempo(ErrorMessage = "El campo '{0}' no debe incluir el tiempo (hora, minutos, etc)")]
        public Object fechaLiquidacion { get; set; }

        [Display(Name = "Rol")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [RegularExpression("^[1-2]$", ErrorMessage = "El campo '{0}' no tiene un valor permitido")]
        public string rol { get; set; }

        /// <summary>
        /// Two uppercase letters, nine uppercase letters or digits and a final digit, so
        /// AB12CD34EF56 matches; any match is 12 characters, within the StringLength limit.
        /// </summary>
        [Display(Name = "Código ISIN")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [StringLength(12, ErrorMessage = "El campo '{0}' debe tener una logitud máxima {1} caracteres")]
        [RegularExpression("^[A-Z]{2}([A-Z0-9]){9}\\d$", ErrorMessage = "El campo '{0}' no tiene un formato válido")]
	    public string codigoISIN { get; set; }

        /// <summary>
        /// Kept as text and parsed culture-invariant by both numeric rules. Trailing zeros count
        /// toward the scale, as decimal keeps them: 1.2345 passes the 4-decimal limit while 1.50000
        /// has scale 5 and fails.
        /// </summary>
        [Display(Name = "Valor facial")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [PrecisionEscalaDeNumero(cantidadDigitosEnteros = 18, cantidadDecimales = 4, ErrorMessage = "El campo '{0}' puede tener en su parte entera hasta {1} dígitos y la parte decimal hasta {2} dígitos")]
        [MayorCero(ErrorMessage = "El campo '{0}' debe ser mayor que cero")]
        public string valorFacial { get; set; }

        /// <summary>
        /// Decimal is the only rule here that fails unparsed text; MayorCero and
        /// PrecisionEscalaDeNumero let it pass. With 2 decimals, 10.25 passes and 10.255 fails; 0
        /// fails MayorCero.
        /// </summary>
        [Display(Name = "Valor transado")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [MayorCero(ErrorMessage = "El campo '{0}' debe ser mayor que cero")]
        [PrecisionEscalaDeNumero(cantidadDigitosEnteros = 18, cantidadDecimales = 2, ErrorMessage = "El campo '{0}' puede tener en su parte entera hasta {1} dígitos y la parte decimal hasta {2} dígitos")]
        [Decimal(ErrorMessage = "El campo '{0}' no tiene un formato numérico válido")]
        public Object valorTransado { get; set; }

        /// <summary>
        /// Same rules as valorTransado but with up to 6 decimals, so 0.123456 passes and 0.1234567
        /// fails.
        /// </summary>
        [Display(Name = "Precio de negociación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [MayorCero(ErrorMessage = "El campo '{0}' debe ser mayor que cero")]
        [PrecisionEscalaDeNumero(cantidadDigitosEnteros = 18, cantidadDecimales = 6, ErrorMessage = "El campo '{0}' puede tener en su parte entera hasta {1} dígitos y la parte decimal hasta {2} dígitos")]
        [Decimal(ErrorMessage = "El campo '{0}' no tiene un formato numérico válido")]
        public Object precio { get; set; }

        /// <summary>
        /// One character from 0 to 5 or 9; 6, 7 and 8 are refused.
        /// </summary>
        [Display(Name = "Tipo de identificación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [RegularExpression("^[0123459]$", ErrorMessage = "El campo '{0}' no tiene un valor permitido")]
        public string tipoIdentificacion { get; set; }

        [Display(Name = "Número de identificación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [StringLength(30, ErrorMessage = "El campo '{0}' debe tener una logitud máxima {1} caracteres")]
        public string Identificacion { get; set; }

        /// <summary>
        /// Optional: without Required, null and empty pass, and StringLength ignores null.
        /// </summary>
        [StringLength(300, ErrorMessage = "El campo '{0}' debe tener una logitud máxima {1} caracteres")]
        [Display(Name = "Nombre o razón social")]
        public string NombreRazonSocial { get; set; }

        /// <summary>
        /// MinimumLength and the maximum are both 3, so exactly three characters are allowed; {1}
        /// in the message is the maximum, 3.
        /// </summary>
        [Display(Name = "Moneda de liquidación")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [StringLength(3, ErrorMessage = "El campo '{0}' debe ser de {1} caracteres", MinimumLength =3)]
        public string MonedaLiquidacion { get; set; }

        [Display(Name = "Custodio")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [StringLength(50, ErrorMessage = "El campo '{0}' debe tener una logitud máxima {1} caracteres")]
        public string Custodio { get; set; }

        [Display(Name = "Entidad contraparte")]
        [Required(ErrorMessage = "El campo '{0}' es requerido")]
        [StringLength(50, ErrorMessage = "El campo '{0}' debe tener una logitud máxima {1} caracteres")]
        public string Entidad { get; set; }

        /// <summary>
        /// The seven strings are compared with string.Equals and must be non-null on this instance;
        /// dates and precio go through object.Equals, so a boxed DateTime or decimal compares by
        /// value and 1.5m equals 1.50m.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is OperacionInternacional))
                return false;
            OperacionInternacional o = ((OperacionInternacional)obj);
            bool resultado = (this.codigoOperacion.Equals(o.codigoOperacion)) &&
                (this.formaLiquidacion.Equals(o.formaLiquidacion))            &&
                (this.rol.Equals(o.rol))                    &&
                (this.codigoISIN.Equals(o.codigoISIN))      &&
                (this.MonedaLiquidacion.Equals(o.MonedaLiquidacion))        &&
                (this.Custodio.Equals(o.Custodio))          &&
                (this.Entidad.Equals(o.Entidad));
            if (((this.fechaNegociacion is DateTime) != (o.fechaNegociacion is DateTime)) &&
                ((this.fechaLiquidacion is DateTime) == (o.fechaLiquidacion is DateTime)) &&
                ((this.precio is decimal) == (o.precio is decimal)))
                return false;

            // A null date or precio equals only a null one on the other side.
            resultado = Equals(this.fechaNegociacion, o.fechaNegociacion) && resultado;
            resultado = Equals(this.fechaLiquidacion, o.fechaLiquidacion) && resultado;
            resultado = Equals(this.precio, o.precio) && resultado;
            return resultado;
        }

        /// <summary>
        /// XORs the hashes of the fields Equals compares, with 0 for a null date or precio; the
        /// string fields must be non-null. Equal decimals such as 1.5m and 1.50m hash alike, so the
        /// hash agrees with Equals.
        /// </summary>
        public override int GetHashCode()
        {
            int H1 = ((this.fechaNegociacion == null) ? 0 : this.fechaNegociacion.GetHashCode());
            int H2 = ((this.fechaLiquidacion == null) ? 0 : this.fechaLiquidacion.GetHashCode());
            int H3 = ((this.precio == null) ? 0 : this.precio.GetHashCode());

            return this.codigoOperacion.GetHashCode() ^
                this.formaLiquidacion.GetHashCode() ^
                H1 ^
                H2 ^
                this.rol.GetHashCode() ^
                this.codigoISIN.GetHashCode() ^
                H3 ^
                this.MonedaLiquidacion.GetHashCode() ^
                this.Custodio.GetHashCode() ^
                this.Entidad.GetHashCode();
        }
    }
}
