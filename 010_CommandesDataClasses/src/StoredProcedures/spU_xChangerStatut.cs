/*
 * Runs the stored procedure spU_xChangerStatut for one GUID taken from a
 * Parameters.spU_xChangerStatut object and stores the procedure's integer return value back into
 * it. Execute goes through connection setup, parameter declaration, ExecuteNonQuery and
 * return-value retrieval in order. It records the current stage in errorSource so that a false
 * result can be traced to the step that failed. Exceptions are caught and kept in the Parameters
 * object rather than thrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
	public class spU_xChangerStatut : IDisposable
	{
		/// <summary>
		/// Starts empty and is never assigned here, so without a caller connection or connection
		/// string, the registry value is used.
		/// </summary>
		private String ConnectionString = "";

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		protected void Dispose(bool Disposing)
		{
			if (Disposing)
			{
			}
		}
		protected void Finalize() {Dispose(false);}

		/// <summary>
		/// Either opens a new connection, which Execute closes afterwards, or creates the command
		/// on the caller's open connection, which Execute leaves open.
		/// </summary>
		private bool InitializeConnection(ref Parameters.spU_xChangerStatut Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand)
		{
			try
			{	//Initialize the SqlConnection
				if (Parameters.SqlConnection==null)
				{	
					String strConnection;
					// Example: a caller string of null or "" skips to the fallbacks, and an empty
					// result from them raises the ArgumentException below, which ends as
					// otherException.
					if (Parameters.ConnectionString==null || Parameters.ConnectionString=="")
						if (ConnectionString=="")
							strConnection=Information.GetConnectionStringFromRegistry();
						else
							strConnection=ConnectionString;
					else
						strConnection=Parameters.ConnectionString;
					if (strConnection=="")
						throw (new ArgumentException("The connection string cannot be empty.","ConnectionString"));
					Parameters.errorSource=ErrorSourceEnum.Err3_ConnectionOpening;
					SqlConnection=new SqlConnection(strConnection);
					SqlConnection.Open();
					SqlCommand=SqlConnection.CreateCommand();
				}
				else	//Use the SqlConnection and SqlTransaction provided
				{	SqlConnection=null;
					// The caller's connection must already be open; its transaction is applied
					// from SqlTransaction just after.
					SqlCommand=Parameters.SqlConnection.CreateCommand();
				}
				SqlCommand.Transaction=Parameters.SqlTransaction;
				SqlCommand.CommandTimeout=Parameters.CommandTimeOut;
				SqlCommand.CommandType=CommandType.StoredProcedure;
				SqlCommand.CommandText="spU_xChangerStatut";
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

		private bool DeclareParameters(ref Parameters.spU_xChangerStatut Parameters, ref SqlCommand SqlCommand)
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
				// A null GUID is sent as SQL NULL; what the procedure does with it is decided on
				// the server.
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_GuidID!=null)			
					WorkParameter.Value=Parameters._Ven_GuidID;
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

		private bool RetrieveParameters(ref Parameters.spU_xChangerStatut Parameters, ref SqlCommand SqlCommand)
		{
			try
			{	//Retrieve output parameters
				// The return value is the only result read back, with SQL NULL stored as null.
				if (SqlCommand.Parameters["@RETURN_VALUE"].Value!=DBNull.Value) 
					Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value);
				else
					Parameters.setRETURN_VALUE(null);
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
		public bool Execute(ref Parameters.spU_xChangerStatut Parameters)
		{
			SqlConnection SqlConnection=null;
			SqlCommand SqlCommand=null;
			bool result=false;
			try
			{
				//Initialize the SqlConnection
				Parameters.errorSource=ErrorSourceEnum.Err1_ConnectionInitialization;
				// On false the exception is already in the Parameters object and ErrorSource still
				// names the stage that failed.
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
				// A SqlException from the procedure keeps ErrorSource at Err4_QueryExecution;
				// other exceptions set Err6_Other.
				SqlCommand.ExecuteNonQuery();
	
				//Get the parameter Values
				Parameters.errorSource=ErrorSourceEnum.Err5_ParametersRetrieval;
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
				// Only a connection opened here is closed.
				if ((SqlConnection!=null) && (SqlConnection.State==ConnectionState.Open))SqlConnection.Close();
				// Runs on every path, including the early returns; only full success resets
				// ErrorSource to Err0_NoError.
				if (result)
					Parameters.errorSource=ErrorSourceEnum.Err0_NoError;
			}
			return result;
		}
	}
}
