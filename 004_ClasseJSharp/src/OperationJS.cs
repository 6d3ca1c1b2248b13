/*
 * Adds three to the count, shifts the date forward that many days, then returns whatever
 * OperationCPP.Travail gives for these values.
 */
using System;
using java;

namespace ClasseJSharp{
	public class OperationJS : java.lang.Object
	{
        public OperationJS()
        {
        }
        public virtual DateTime Travail(int NombreA,DateTime Date,string ConnectionString) 
        {
          NombreA = NombreA + 3;
          // For example, NombreA 2 becomes 5, so the date moves five days.
          Date = Date.AddDays(NombreA);
          ClasseCPP.OperationCPP a = new ClasseCPP.OperationCPP();
          return a.Travail(NombreA,Date,ConnectionString);
        }
    }
}
