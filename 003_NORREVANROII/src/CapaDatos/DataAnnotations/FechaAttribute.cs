/*
 * Validation rule that passes null or a boxed DateTime and fails any other value, so date text
 * left unparsed is reported.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    public class FechaAttribute : ValidationAttribute
    {
        public FechaAttribute()
        {
        }

        public override bool IsValid(object value)
        {
            if (value == null)
                return true;
            if (value is DateTime)
                return true;
            else
                return false;
        }
    }
}
