using System;

namespace DocumentationXML
{
   /// <summary>
   /// An Employe
   /// </summary>
    public class Employe
    {
        private string nom;

        /// <summary>
        /// Creates an employe
        /// </summary>
        /// <param name="Nom">last name</param>
        public Employe(string Nom)
        {
            // The name is stored as given, with no check, so a null name stays null.
            nom = Nom;
        }

        /// <summary>
        /// The name of the employe
        /// </summary>
        public string Nom
        {
            get
            {
                return nom;
            }
        }

        /// <summary>
        /// Compute the employee's prime
        /// </summary>
        /// <returns>The prime</returns>
        public decimal CalculPrime(Single Note)
        {
            // The note argument is ignored, so every employe gets the same prime of 1000.
            return 1000;
        }

        public VehiculeFonction Vehicule()
        {
            // Each call builds a new vehicle with the same registration, so two calls never return
            // the same instance.
            return new VehiculeFonction("524 BQS 92");
        }    
    }
}
