namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa a un Tipo de Identificación SINPE válido.
    /// </summary>
    public class TipoIdentificacionSinpe
    {
        public TipoIdentificacionSinpe()
        {
        }

        /// <summary>
        /// Trimmed when checking the type but not when looking up the pattern, so stored padding
        /// disables the format check.
        /// </summary>
        public string CoTipoIdentificacion { get; set; }

        public string DePersona { get; set; }

        public string DeTipoIdentificación { get; set; }

        public string DeFormato { get; set; }

        /// <summary>
        /// Applied unanchored with Regex.Match, so it should include ^ and $ to cover the whole
        /// number.
        /// </summary>
        public string DeExpresionRegular { get; set; }
    }
}
