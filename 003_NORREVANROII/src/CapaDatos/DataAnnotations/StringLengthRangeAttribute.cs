using System.ComponentModel.DataAnnotations;

namespace NORREVAN.ROII.CapaDatos.DataAnnotations
{
    /// <summary>
    /// A StringLength specified to just allow verifying against Mininum (or better "PossibleEmpty")
    /// </summary>
    public class StringLengthRangeAttribute : ValidationAttribute
    {
        /// <summary>
        /// Gets or sets the minimum length of the string.
        /// </summary>
        public int Minimum { get; set; }
        /// <summary>
        /// Gets or sets the maximum length of the string.
        /// </summary>
        public int Maximum { get; set; }

        /// <summary>
        /// Defaults give no effective limit: length 0 up to int.MaxValue.
        /// </summary>
        public StringLengthRangeAttribute()
        {
            this.Minimum = 0;
            this.Maximum = int.MaxValue;
        }

        /// <summary>
        /// Returns true if this instance is valid.
        /// </summary>
        public override bool IsValid(object value)
        {
            // Non-string values and empty strings always pass, so Minimum applies only to
            // non-empty text.
            string val = value as string;
            if (!string.IsNullOrEmpty(val))
            {
                int length = val.Length;
                return length >= this.Minimum && length <= this.Maximum;
            }
            return true;
        }
    }
}
