namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa a un Estado de Instrumento SINPE válido.
    /// </summary>
    public class EstadoInstrumento
    {
        public EstadoInstrumento()
        {
        }

        /// <summary>
        /// Compared exactly with the line's code, which is trimmed and upper case, so stored codes
        /// must match that form.
        /// </summary>
        public string CoEstadoInstrumento { get; set; }

        public string DeEstadoInstrumento { get; set; }
    }
}
