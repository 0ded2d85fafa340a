using System;
using System.Collections.Generic;

namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa un Asiento de Custodia de sobres de Participantes.
    /// </summary>
    public class AsientoAC
    {
        /// <summary>
        /// Declared as a limit but nothing shown here reads it, so no cap is enforced.
        /// </summary>
        public const long CANT_MAX_ERRORES = 200;

        public long NuAsiento { get; set; }
        public int CoPeriodicidad { get; set; }
        public int NuAño { get; set; }
        public int NuPeriodo { get; set; }
        public string CoRegulado { get; set; }
        public int CoRol { get; set; }
        public int CoPaquete { get; set; }
        public DateTime fechaCustodia { get; set; }

        /// <summary>
        /// Filled by the caller; the constructor only guarantees it is never null at the start.
        /// </summary>
        public List<KeyValuePair<int, string>> ErroresValidacionAsiento { get; set; }
        private List<LineaAC> Plineas;

        /// <summary>
        /// Lista que contiene las líneas detalle del Asiento de Custodia que fueron parseadas correctamente.
        /// </summary>
        public List<LineaAC> Lineas { get { return Plineas; } }

        /// <summary>
        /// Constructor.
        /// </summary>
        public AsientoAC()
        {
            Plineas = new List<LineaAC>();
            ErroresValidacionAsiento = new List<KeyValuePair<int, string>>();
        }

        /// <summary>
        /// Método que adiciona una nueva línea al Asiento.
        /// </summary>
        /// <param name="pLineaAC"></param>
        public void AddLinea(LineaAC pLineaAC)
        {
            // Only lines that were parsed without error are meant to be added, as the Lineas
            // summary states.
            Plineas.Add(pLineaAC);
        }
    }
}
