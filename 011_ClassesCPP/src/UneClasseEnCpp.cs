namespace ClassesCPP
{
	/// <summary>
	/// Base of the person chain: the name given to the constructor, and the fields that the
	/// classes derived from it fill (first name, address, age).
	/// </summary>
	public class UneClasseEnCpp
	{
		private string nom;
		protected string sPrenom;
		protected string adresse;
		protected int age;

		public UneClasseEnCpp(string Nom)
		{
			nom = Nom;
		}

		public string Nom
		{
			get { return nom; }
		}

		public virtual string get_Adresse()
		{
			return adresse;
		}

		public virtual void set_Adresse(string Adresse)
		{
			adresse = Adresse;
		}
	}
}
