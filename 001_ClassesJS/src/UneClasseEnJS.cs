using ClassesVB;

namespace ClassesJS
{
	public class UneClasseEnJS : UneClasseEnVB // Classe issue d'une classe du projet ClassesVB. On spécialise
	{
		#region   "   Constructeurs d'un objet UneClasseEnJS"

		/// <summary>
		/// Name and first name go to the base constructor; the address is stored only after the
		/// base part is built.
		/// </summary>
		public UneClasseEnJS(string Nom, string Prenom, string Adresse) : base(Nom, Prenom)
		{
			this.adresse = Adresse;
		}

		#endregion

		#region   "   Méthodes d'accès"

		/// <summary>
		/// Overrides the base accessor, so callers typed as UneClasseEnVB read this address too.
		/// </summary>
		public override string get_Adresse()
		{
			return adresse;
		}

		public override void set_Adresse(string Adresse)
		{
			adresse = Adresse;
		}

		#endregion

	}

} // namespace ClassesJS
