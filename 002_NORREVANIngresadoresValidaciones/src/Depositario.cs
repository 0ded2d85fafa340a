namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa a un Depositario o Custodio válido.
    /// </summary>
    public class Depositario
    {
        public Depositario()
        {
        }

        /// <summary>
        /// Compared exactly with the line's code, which is upper case, so stored codes must be
        /// upper case too.
        /// </summary>
        public string CoDepositario { get; set; }
        public string NoDepositario { get; set; }
    }
}
