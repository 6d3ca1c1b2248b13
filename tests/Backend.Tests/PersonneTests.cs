/*
 * Checks that a person built by UneClasseEnCS reads the same through its UneClasseEnVB view, and
 * that Prenom turns assigned values into text.
 */
using System;
using ClassesCS;
using ClassesVB;
using Xunit;

public class PersonneTests
{
	[Fact]
	public void EachLayerReadsThePersonBuiltByUneClasseEnCS()
	{
		UneClasseEnCS Personne = new UneClasseEnCS("Dupont", "Jean", "1 rue de Paris", 42);
		// The test expects an address written through this view to be read back through Personne.
		UneClasseEnVB CommeVB = Personne;

		Assert.Equal("Dupont", CommeVB.Nom);
		Assert.Equal("Jean", CommeVB.Prenom);
		Assert.Equal("1 rue de Paris", CommeVB.get_Adresse());
		Assert.Equal(42, Personne.Age);

		CommeVB.set_Adresse("2 rue de Lyon");
		Assert.Equal("2 rue de Lyon", Personne.get_Adresse());
	}

	[Fact]
	public void PrenomTurnsAValueIntoTextAndRefusesOneThatDoesNotConvert()
	{
		UneClasseEnCS Personne = new UneClasseEnCS("Dupont", "Jean", "1 rue de Paris", 42);
		Personne.Prenom = 12;
		Assert.Equal("12", Personne.Prenom);
		// A plain object has no conversion to text, so the setter is expected to throw.
		Assert.Throws<InvalidCastException>(() => Personne.Prenom = new object());
	}
}
