/*
 * Validation rule that passes null or a boxed decimal and fails anything else, even numeric text,
 * so the field must already hold a parsed value.
 */
using System.ComponentModel.DataAnnotations;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    public class DecimalAttribute : ValidationAttribute
    {
        public DecimalAttribute()
        {
        }

        public override bool IsValid(object value)
        {
            if (value != null)
            {
                if (value is decimal)
                    return true;
                else
                    return false;
            }
            else
                return true;
        }
    }
}
