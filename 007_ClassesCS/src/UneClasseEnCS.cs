/*
 * Extends UneClasseEnJS with a read-write Age property stored in age.
 */
using ClassesJS;

namespace ClassesCS
{
  public class UneClasseEnCS : UneClasseEnJS
  {
    public UneClasseEnCS(string Nom, string Prenom, string Adresse, int Age) : base(Nom, Prenom, Adresse)
    {
      // Runs after the base constructor has received Nom, Prenom and Adresse.
      age = Age;
    }

    public int Age
    {
      get
      {
        return age;
      }

      set
      {
        age = value;
      }
    }
  }
}
