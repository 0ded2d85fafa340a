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
        /// Trimmed both when checking the type and when looking up its pattern, so stored padding
        /// does not matter.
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
