using System;
using System.Collections.Generic;

namespace NORREVAN.Ingresadores.ValidacionesAC
{
    /// <summary>
    /// Clase que representa un lote de Asientos de Custodia de sobres de Participantes.
    /// </summary>
    public class ArchivoAC
    {
        /// <summary>
        /// Identifies the batch; the lines of each entry carry their own entry number instead of a
        /// reference back to the file.
        /// </summary>
        public long NuArchivo { get; set; }
        public int NuVersion { get; set; }
        public int CoPeriodicidad { get; set; }
        public int NuAno { get; set; }
        public int NuPeriodo { get; set; }
        public string CoReguladoEncargado { get; set; }
        public int CoRol { get; set; }
        public DateTime fechaCustodia { get; set; }
        /// <summary>
        /// Each pair holds a number and a message; nothing shown here fills it, so it starts empty.
        /// </summary>
        public List<KeyValuePair<int, string>> ErroresValidacionArchivo { get; set; }

        private List<AsientoAC> pAsientosAC;
        /// <summary>
        /// Exposes the list itself, so callers can change its contents even though the property has
        /// no setter.
        /// </summary>
        public List<AsientoAC> Asientos
        {
            get { return pAsientosAC; }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public ArchivoAC()
        {
            ErroresValidacionArchivo = new List<KeyValuePair<int, string>>();
            pAsientosAC = new List<AsientoAC>();           
        }

        /// <summary>
        /// Método que adiciona un nuevo asiento al archivo.
        /// </summary>
        /// <param name="pAsientoAC"></param>
        public void AddAsiento(AsientoAC pAsientoAC)
        {
            // Entries keep insertion order and duplicates are not checked.
            pAsientosAC.Add(pAsientoAC);
        }
    }
}
