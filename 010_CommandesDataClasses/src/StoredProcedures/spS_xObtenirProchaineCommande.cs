/*
 * Runs the stored procedure spS_xObtenirProchaineCommande and copies its results back into the
 * matching Parameters object. Execute drives four stages in order. InitializeConnection picks or
 * opens a connection and prepares the command, DeclareParameters sends the current values as
 * input/output parameters, ExecuteNonQuery runs the procedure, and RetrieveParameters reads the
 * outputs and return value back into the same object. Execute sets errorSource before each stage.
 * Each helper catches its own exceptions into sqlException or otherException and returns false, so
 * failures are reported through the result and the Parameters object rather than thrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
	public class spS_xObtenirProchaineCommande : IDisposable
	{
		/// <summary>
		/// Starts empty and nothing in this class assigns it, so when the caller supplies neither a
		/// connection nor a connection string, the registry value is used.
		/// </summary>
		private String ConnectionString = "";

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// No resources are held between calls, because Execute disposes its command and closes any
		/// connection it opened, so Dispose has nothing to release.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing)
			{
			}
		}
		protected void Finalize() {Dispose(false);}

		/// <summary>
		/// Produces the command for Execute; the out connection is non-null only when this method
		/// opened it, which tells Execute whether to close it.
		/// </summary>
		private bool InitializeConnection(ref Parameters.spS_xObtenirProchaineCommande Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand)
		{
			try
			{	//Initialize the SqlConnection
				if (Parameters.SqlConnection==null)
				{	
					String strConnection;
					// The caller's ConnectionString takes priority, then this class's field, then
					// Information.GetConnectionStringFromRegistry().
					if (Parameters.ConnectionString==null || Parameters.ConnectionString=="")
						if (ConnectionString=="")
							strConnection=Information.GetConnectionStringFromRegistry();
						else
							strConnection=ConnectionString;
					else
						strConnection=Parameters.ConnectionString;
					// Example: no caller string and an empty registry value throw here. The
					// general catch stores the ArgumentException in otherException and Execute
					// returns false, with ErrorSource still Err1_ConnectionInitialization.
					if (strConnection=="")
						throw (new ArgumentException("The connection string cannot be empty.","ConnectionString"));
					// Set before Open so that a failed Open leaves ErrorSource at
					// Err3_ConnectionOpening.
					Parameters.errorSource=ErrorSourceEnum.Err3_ConnectionOpening;
					SqlConnection=new SqlConnection(strConnection);
					SqlConnection.Open();
					SqlCommand=SqlConnection.CreateCommand();
				}
				else	//Use the SqlConnection and SqlTransaction provided
				{	SqlConnection=null;
					// The command borrows the caller's connection, which must already be open for
					// ExecuteNonQuery to succeed.
					SqlCommand=Parameters.SqlConnection.CreateCommand();
				}
				// Copied in both branches; a null transaction means the command runs outside any
				// transaction.
				SqlCommand.Transaction=Parameters.SqlTransaction;
				SqlCommand.CommandTimeout=Parameters.CommandTimeOut;
				SqlCommand.CommandType=CommandType.StoredProcedure;
				SqlCommand.CommandText="spS_xObtenirProchaineCommande";
				return true;
			}
			catch (SqlException ex)
			{	SqlConnection=null;
				SqlCommand=null;
				Parameters.sqlException=ex;
				return false;
			}
			catch (Exception ex)
			{	SqlConnection=null;
				SqlCommand=null;
				Parameters.otherException=ex;
				return false;
			}
		}

		private bool DeclareParameters(ref Parameters.spS_xObtenirProchaineCommande Parameters, ref SqlCommand SqlCommand)
		{	
			try
			{
				SqlParameter WorkParameter;
				WorkParameter=new SqlParameter("@RETURN_VALUE",SqlDbType.Int,4);
				WorkParameter.Direction=ParameterDirection.ReturnValue;
				WorkParameter.IsNullable=true;
				WorkParameter.Value=DBNull.Value;
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_GuidID",SqlDbType.UniqueIdentifier,16);
				// InputOutput means each value is both sent and replaced by what the procedure
				// writes back, so after a successful run the caller's inputs hold the procedure's
				// outputs.
				WorkParameter.Direction=ParameterDirection.InputOutput;
				if (Parameters._Ven_GuidID!=null)			
					WorkParameter.Value=Parameters._Ven_GuidID;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				// With Size 255, a longer input string is truncated when sent, and returned text
				// is limited to 255 characters.
				WorkParameter=new SqlParameter("@Ven_StrNomClient",SqlDbType.VarChar,255);
				WorkParameter.Direction=ParameterDirection.InputOutput;
				if (Parameters._Ven_StrNomClient!=null)			
					WorkParameter.Value=Parameters._Ven_StrNomClient;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_DatVente",SqlDbType.DateTime,16);
				WorkParameter.Direction=ParameterDirection.InputOutput;
				if (Parameters._Ven_DatVente!=null)			
					WorkParameter.Value=Parameters._Ven_DatVente;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_StrProduit",SqlDbType.VarChar,255);
				WorkParameter.Direction=ParameterDirection.InputOutput;
				if (Parameters._Ven_StrProduit!=null)			
					WorkParameter.Value=Parameters._Ven_StrProduit;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_LngQuantite",SqlDbType.Int,4);
				WorkParameter.Direction=ParameterDirection.InputOutput;
				if (Parameters._Ven_LngQuantite!=null)			
					WorkParameter.Value=Parameters._Ven_LngQuantite;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				return true;
			}
			catch (SqlException ex)
			{	Parameters.sqlException=ex;
				return false;
			}
			catch (Exception ex)
			{	Parameters.otherException=ex;
				return false;
			}
		}

		private bool RetrieveParameters(ref Parameters.spS_xObtenirProchaineCommande Parameters, ref SqlCommand SqlCommand)
		{
			try
			{	//Retrieve output parameters
				// DBNull becomes null in the Parameters object, so callers test for null, never
				// DBNull; a SQL NULL GUID output, for example, leaves _Ven_GuidID null.
				if (SqlCommand.Parameters["@RETURN_VALUE"].Value!=DBNull.Value) 
					Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value);
				else
					Parameters.setRETURN_VALUE(null);
				if (SqlCommand.Parameters["@Ven_GuidID"].Value!=DBNull.Value) 
					Parameters._Ven_GuidID=SqlCommand.Parameters["@Ven_GuidID"].Value;
				else
					Parameters._Ven_GuidID=null;
				if (SqlCommand.Parameters["@Ven_StrNomClient"].Value!=DBNull.Value) 
					Parameters._Ven_StrNomClient=SqlCommand.Parameters["@Ven_StrNomClient"].Value;
				else
					Parameters._Ven_StrNomClient=null;
				if (SqlCommand.Parameters["@Ven_DatVente"].Value!=DBNull.Value) 
					Parameters._Ven_DatVente=SqlCommand.Parameters["@Ven_DatVente"].Value;
				else
					Parameters._Ven_DatVente=null;
				if (SqlCommand.Parameters["@Ven_StrProduit"].Value!=DBNull.Value) 
					Parameters._Ven_StrProduit=SqlCommand.Parameters["@Ven_StrProduit"].Value;
				else
					Parameters._Ven_StrProduit=null;
				if (SqlCommand.Parameters["@Ven_LngQuantite"].Value!=DBNull.Value) 
					Parameters._Ven_LngQuantite=SqlCommand.Parameters["@Ven_LngQuantite"].Value;
				else
					Parameters._Ven_LngQuantite=null;
				return true;
			}
			catch (SqlException ex)
			{	Parameters.sqlException=ex;
				return false;
			}
			catch (Exception ex)
			{	Parameters.otherException=ex;
				return false;
			}
		}

		//Executes a stored procedure in a connection
		public bool Execute(ref Parameters.spS_xObtenirProchaineCommande Parameters)
		{
			SqlConnection SqlConnection=null;
			SqlCommand SqlCommand=null;
			bool result=false;
			try
			{
				//Initialize the SqlConnection
				Parameters.errorSource=ErrorSourceEnum.Err1_ConnectionInitialization;
				// On false the helper has already stored the exception. Returning inside try still
				// runs finally, which keeps ErrorSource at the failing stage because result is
				// false.
				result=InitializeConnection(ref Parameters,out SqlConnection, out SqlCommand);
				if (!result)
					return false;

				//Declare Parameters
				Parameters.errorSource=ErrorSourceEnum.Err2_ParametersSetting;
				result=DeclareParameters(ref Parameters, ref SqlCommand);
				if (!result)
					return false;

				//Execute the stored procedure
				Parameters.errorSource=ErrorSourceEnum.Err4_QueryExecution;
				// A SqlException here reaches the first catch, which leaves ErrorSource at
				// Err4_QueryExecution; any other exception switches it to Err6_Other.
				SqlCommand.ExecuteNonQuery();
	
				//Get the parameter Values
				Parameters.errorSource=ErrorSourceEnum.Err5_ParametersRetrieval;
				// If copying back fails, result is false and ErrorSource stays
				// Err5_ParametersRetrieval.
				result=RetrieveParameters(ref Parameters, ref SqlCommand);	
			}
			catch (SqlException ex)
			{	Parameters.sqlException=ex;
				result=false;			
			}
			catch (Exception ex)
			{	Parameters.otherException=ex;
				result=false;
				Parameters.errorSource=ErrorSourceEnum.Err6_Other;
			}
			finally
			{
				//CleanUp
				if (SqlCommand!=null)SqlCommand.Dispose();
				// Only a connection opened here is closed. A caller connection is never closed
				// because SqlConnection is null in that case.
				if ((SqlConnection!=null) && (SqlConnection.State==ConnectionState.Open))SqlConnection.Close();
				// Only full success resets ErrorSource to Err0_NoError. Execute does not clear
				// sqlException or otherException, so an exception from an earlier call can still
				// be present after a successful one.
				if (result)
					Parameters.errorSource=ErrorSourceEnum.Err0_NoError;
			}
			return result;
		}
	}
}
