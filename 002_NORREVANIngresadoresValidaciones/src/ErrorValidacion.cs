namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa un error de validación con descripción.
    /// </summary>
    public class ErrorValidacion
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="pNuLinea"></param>
        /// <param name="pDesc"></param>
        public ErrorValidacion(long pNuAsiento, long pNuLinea, string pDesc)
        {
            NuAsiento = pNuAsiento;
            NuLinea = pNuLinea;
            Descripcion = pDesc;
        }

        /// <summary>
        /// Número de Asiento.
        /// </summary>
        public long NuAsiento { get; }

        /// <summary>
        /// Número de línea del asiento que presentó el error.
        /// </summary>
        public long NuLinea { get; }
        
        /// <summary>
        /// Descripión del error.
        /// </summary>
        public string Descripcion { get; }

        /// <summary>
        /// Retorna la descripción del error más el número de línea.
        /// </summary>
        public string DescripcionFull { get { return "Línea " + NuLinea.ToString() + ": " + Descripcion; } }
    }
}
