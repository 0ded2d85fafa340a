/*
 * Holds Spanish display texts as constants: field labels for the dates, identification, name,
 * securities account and settlement currency, and the names of person and entity categories. Five
 * labels repeat the Display names on OperacionInternacional. Being const, the values are copied
 * into any assembly that uses them, so that assembly must be rebuilt after a change.
 */
namespace NORREVAN.ROII.CapaDatos.Modelos
{
    public class Constantes
    {
        public const string FECHA_NEGOCIACION   = "Fecha de negociación";
        public const string FECHA_LIQUIDACION   = "Fecha de liquidación";
        public const string NUMERO_ID           = "Número de identificación";
        public const string NOMBRE_RAZON        = "Nombre o razón social";
        
        public const string PERSONA_FISICA_NACIONAL         = "Persona Física Nacional";
        public const string PERSONA_FISICA_RESIDENTE        = "Persona Física Residente";
        public const string GOBIERNO                        = "Gobierno";
        public const string PERSONA_JURIDICO                = "Persona Jurídica";
        public const string INSTITUCION_AUTONOMA            = "Institución Autónoma";
        public const string DIPLOMATICO                     = "Diplomático";
        public const string EXTRANJERO_NO_RESIDE            = "Extranjero No Residente";

        public const string CUENTA_VALOR = "Cuenta de valores";
        public const string MONEDA_LIQUIDACION = "Moneda de liquidación";
    }
}
