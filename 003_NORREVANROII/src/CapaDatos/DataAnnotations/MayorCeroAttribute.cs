using System;
using System.ComponentModel.DataAnnotations;
using System.Globalization;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    public class MayorCeroAttribute : ValidationAttribute
    {
        public MayorCeroAttribute()
        {
        }

        /// <summary>
        /// Null and non-numeric input pass; only a value that parses as decimal must be strictly
        /// positive, so zero fails. Values are read culture-invariant, as the readers and the XML
        /// hold the facial value.
        /// </summary>
        public override bool IsValid(object value)
        {

            if (value == null)
                return true;
            decimal number;
            if (decimal.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Number, CultureInfo.InvariantCulture, out number))
            {
                return number > 0;
            }
            else
                return true;
        }
    }
}
