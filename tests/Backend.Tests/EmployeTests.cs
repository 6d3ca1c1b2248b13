/*
 * Checks that an employee named Martin gets a prime of 1000 at a rate of 3.5 and a fixed company
 * car.
 */
using DocumentationXML;
using Xunit;

public class EmployeTests
{
	[Fact]
	public void AnEmployeHasItsPrimeAndItsCompanyCar()
	{
		Employe Employe = new Employe("Martin");
		Assert.Equal(1000m, Employe.CalculPrime(3.5f));
		VehiculeFonction Vehicule = Employe.Vehicule();
		Assert.Equal("524 BQS 92", Vehicule.Immatriculation);
		Assert.Equal("Renault", Vehicule.Marque);
		Assert.Equal("406", Vehicule.Modele);
	}
}
