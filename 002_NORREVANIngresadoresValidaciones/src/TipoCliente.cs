namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa a un Tipo de Cliente SINPE válido.
    /// </summary>
    public class TipoCliente
    {
        public TipoCliente()
        {
        }

        /// <summary>
        /// Compared exactly and case-sensitively with the trimmed, upper-case value from the line.
        /// </summary>
        public string CoTipoCliente { get; set; }
        public string DeTipoCliente { get; set; }
    }
}
