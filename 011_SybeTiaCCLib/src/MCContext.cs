using SybeTia.CCLib.Interface;

namespace SybeTia.CCLib
{
    /// <summary>
    /// Contiene los datos del contexto de la aplicación
    /// </summary>
    public static class MCContext
    {
        /// <summary>
        /// Referencia a los datos de la instancia de SybeTia
        /// </summary>
        public static IMCAppInstance? APPINSTANCE { get; set; }

        /// <summary>
        /// Referencia a los datos de la instancia del service
        /// </summary>
        public static IMCService? SERVICE {  get; set; }

        /// <summary>   
        /// Exclusión mutua de la instancia para evitar que se inicie más de una vez el proceso.   
        /// </summary>
        public static Mutex? InstanceMutex { get; set; }

    }
}
