using System.ComponentModel.DataAnnotations;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    public class MayorCeroAttribute : ValidationAttribute
    {
        public MayorCeroAttribute()
        {
        }

        /// <summary>
        /// Null and non-numeric input pass; only a value that parses as decimal must be strictly
        /// positive, so zero fails.
        /// </summary>
        public override bool IsValid(object value)
        {

            if (value == null)
                return true;
            decimal number;
            if (decimal.TryParse(value.ToString(), out number))
            {
                return number > 0;
            }
            else
                return true;
        }
    }
}
