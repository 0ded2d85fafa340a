/*
 * Validation rule that fails only a DateTime with a time of day; null, non-dates and midnight
 * values pass, leaving those cases to Required and Fecha.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    public class FechaSinTiempoAttribute : ValidationAttribute
    {
        public FechaSinTiempoAttribute()
        {
        }

        public override bool IsValid(object value)
        {

            if (value != null)
                if (value is DateTime)
                {
                    TimeSpan time = ((DateTime)value).TimeOfDay;
                    if (time.Ticks != 0)
                        return false;
                }
            return true;
        }
    }
}
