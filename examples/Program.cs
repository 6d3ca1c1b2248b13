/*
 * Calls each library once and prints what comes back: the person and employee classes, the J#
 * operation over an integrated login on this machine, the date text box, then one sale inserted,
 * listed and deleted over a SQL login. The delete takes the id that the insert wrote back into
 * Vente._Ven_GuidID, so it removes the sale made here, and the printed ErrorSource tells whether
 * that worked.
 */
using System;
using System.Data.SqlClient;
using Commandes.DataClasses;
using P = Commandes.DataClasses.Parameters;
using S = Commandes.DataClasses.StoredProcedures;

// One short use of each library. Run with the stand-ins up: bash stubs/run mono examples/bin/Debug/net48/Examples.exe
static class Program
{
	static void Main()
	{
		ClassesCS.UneClasseEnCS Personne = new ClassesCS.UneClasseEnCS("Dupont", "Jean", "1 rue de Paris", 42);
		Console.WriteLine(Personne.Nom + " " + Personne.Prenom + ", " + Personne.get_Adresse() + ", " + Personne.Age);

		DocumentationXML.Employe Employe = new DocumentationXML.Employe("Martin");
		DocumentationXML.VehiculeFonction Vehicule = Employe.Vehicule();
		Console.WriteLine(Employe.Nom + ": " + Employe.CalculPrime(4) + ", " + Vehicule.Marque + " " + Vehicule.Modele + " " + Vehicule.Immatriculation);

		string Integree = "Data Source=" + Environment.MachineName + "; Initial Catalog=Commandes; Integrated Security=SSPI";
		Console.WriteLine(new ClasseJSharp.OperationJS().Travail(2, new DateTime(2002, 3, 14), Integree));

		Controles.DateTimeTextBox Boite = new Controles.DateTimeTextBox();
		// The second text is not a date; an exception from DateCourante is printed rather than
		// ending the run.
		foreach (string Texte in new[] { new DateTime(2002, 3, 14).ToString(), "pas une date" })
		{
			Boite.Text = Texte;
			try { Console.WriteLine(Boite.DateCourante); }
			catch (Exception Erreur) { Console.WriteLine(Erreur.Message); }
		}

		string Connexion = Information.BuildConnectionString("localhost", "Commandes", "account", "password");
		P.spI_tVente Vente = new P.spI_tVente();
		Vente.ConnectionString = Connexion;
		Vente._Ven_StrNomClient = "Durand";
		Vente._Ven_DatVente = new DateTime(2002, 3, 14);
		Vente._Ven_StrProduit = "Stylo";
		Vente._Ven_LngQuantite = 2;
		Vente._Ven_LngStatus = 1;
		new S.spI_tVente().Execute(ref Vente);

		P.spS_tVente Liste = new P.spS_tVente();
		Liste.ConnectionString = Connexion;
		SqlDataReader Lignes;
		// The reader is handed over only when Execute returns true, and the using block closes it,
		// which gives its connection back.
		if (new S.spS_tVente().Execute(ref Liste, out Lignes))
			using (Lignes)
				while (Lignes.Read())
					Console.WriteLine(Lignes[S.spS_tVente.Fields.Ven_GuidID.ColumnIndex] + " " + Lignes[S.spS_tVente.Fields.Ven_StrNomClient.ColumnIndex] + " " + Lignes[S.spS_tVente.Fields.Ven_StrProduit.ColumnIndex]);

		P.spD_tVente Suppression = new P.spD_tVente();
		Suppression.ConnectionString = Connexion;
		Suppression._Ven_GuidID = Vente._Ven_GuidID;
		new S.spD_tVente().Execute(ref Suppression);
		Console.WriteLine(Suppression.ErrorSource);
	}
}
