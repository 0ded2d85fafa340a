using System;
using System.ComponentModel.DataAnnotations;
using System.Globalization;
using System.Data.SqlTypes;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    public class PrecisionEscalaDeNumeroAttribute : ValidationAttribute
    {
        public int cantidadDecimales { get; set; }
        public int cantidadDigitosEnteros { get; set; }
        public PrecisionEscalaDeNumeroAttribute()
        {
            this.cantidadDecimales = 0;
            this.cantidadDigitosEnteros = 18;
        }

        /// <summary>
        /// Null or non-numeric text passes here so Required and Decimal report those cases; only
        /// the digit counts are checked. Values are read culture-invariant, as the readers and the
        /// XML hold the facial value.
        /// </summary>
        public override bool IsValid(object value)
        {

            if (value == null)
                return true;
            decimal numero;
            bool esDecimal = decimal.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Number, CultureInfo.InvariantCulture, out numero);
            if (!esDecimal)
                return true;

            // SqlDecimal keeps the parsed scale, so trailing zeros count: "1.500" has scale 3 and
            // integer digits 1, and fails when cantidadDecimales is 2.
            int pDecimal = ((SqlDecimal)numero).Scale;
            int pEntera = ((SqlDecimal)numero).Precision - pDecimal;
            bool validaDecimales = (cantidadDecimales >= pDecimal);
            bool validaEnteros = (cantidadDigitosEnteros >= pEntera);
            return validaDecimales && validaEnteros;
        }

        public override string FormatErrorMessage(string name)
        {
            // Placeholder {1} is the integer digit limit and {2} the decimal limit, matching the
            // messages on the model.
            return string.Format(CultureInfo.CurrentCulture, ErrorMessageString, name, cantidadDigitosEnteros.ToString(), cantidadDecimales.ToString());
        }
    }
}
