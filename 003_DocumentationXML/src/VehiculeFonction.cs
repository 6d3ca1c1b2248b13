/*
 * Holds a company vehicle's registration, brand and model as read-only values; only the
 * registration comes from the caller, while brand and model are fixed by the constructor.
 */
namespace DocumentationXML
{
    /// <summary>
    /// A vehicle
    /// </summary>
    public class VehiculeFonction
    {
        private string immatriculation;
        private string marque;
        private string modele;
        /// <summary>
        /// The registration is stored unchecked, so a null or empty value is returned as is by
        /// Immatriculation.
        /// </summary>
        public VehiculeFonction(string Immatriculation)
        {
            immatriculation = Immatriculation; marque = "Renault";
             modele = "406";
        }
        public string Immatriculation
        {
            get
            {
                return immatriculation;
            }
        }
        public string Marque
        {
            get
            {
                return marque;
            }
        }
        public string Modele
        {
            get
            {
                return modele;
            }
        }
    }
}
