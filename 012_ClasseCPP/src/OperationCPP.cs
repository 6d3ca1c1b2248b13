/*
 * Runs spX_xCalculComplique on the given connection string with NombreA and Date, and returns the
 * date the procedure writes back into _Date, which serves as both input and output. When Execute
 * reports failure, the SqlException is thrown if there is one, or else OtherException.
 */
using System;

namespace ClasseCPP
{
	/// <summary>
	/// Runs spX_xCalculComplique and hands back the date it returns.
	/// </summary>
	public class OperationCPP
	{
		public DateTime Travail(int NombreA, DateTime Date, string ConnectionString)
		{
			Commandes.DataClasses.Parameters.spX_xCalculComplique Parameters = new Commandes.DataClasses.Parameters.spX_xCalculComplique();
			Parameters._NbA = NombreA;
			Parameters._Date = Date;
			Parameters.ConnectionString = ConnectionString;
			Commandes.DataClasses.StoredProcedures.spX_xCalculComplique Procedure = new Commandes.DataClasses.StoredProcedures.spX_xCalculComplique();
			if (!Procedure.Execute(ref Parameters))
			{
				if (Parameters.SqlException != null) throw Parameters.SqlException;
				throw Parameters.OtherException;
			}
			return (DateTime)Parameters._Date;
		}
	}
}
