/*
 * Runs the stored procedure spU_tVente with the values held in a Parameters.spU_tVente object and
 * stores the procedure's return value back into it. Execute calls InitializeConnection,
 * DeclareParameters, ExecuteNonQuery and RetrieveParameters in that order, setting errorSource
 * before each so that a failure names its stage. All seven values are sent as input-only
 * parameters, so only the return value comes back. The helpers catch their own exceptions into the
 * Parameters object and report failure by returning false.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
	public class spU_tVente : IDisposable
	{
		private String ConnectionString = "";

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Nothing is held between calls, so Dispose has nothing to release.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing)
			{
			}
		}
		protected void Finalize() {Dispose(false);}

		/// <summary>
		/// Returns a ready command, plus a connection only when one was opened here; on any
		/// exception both outs are null and the exception is stored in the Parameters object.
		/// </summary>
		private bool InitializeConnection(ref Parameters.spU_tVente Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand)
		{
			try
			{	//Initialize the SqlConnection
				if (Parameters.SqlConnection==null)
				{	
					String strConnection;
					// Order of choice: the caller's ConnectionString, then this class's field,
					// which nothing here assigns, then
					// Information.GetConnectionStringFromRegistry().
					if (Parameters.ConnectionString==null || Parameters.ConnectionString=="")
						if (ConnectionString=="")
							strConnection=Information.GetConnectionStringFromRegistry();
						else
							strConnection=ConnectionString;
					else
						strConnection=Parameters.ConnectionString;
					if (strConnection=="")
						throw (new ArgumentException("The connection string cannot be empty.","ConnectionString"));
					// Set just before Open so that a failed Open reports Err3_ConnectionOpening
					// instead of Err1_ConnectionInitialization.
					Parameters.errorSource=ErrorSourceEnum.Err3_ConnectionOpening;
					SqlConnection=new SqlConnection(strConnection);
					SqlConnection.Open();
					SqlCommand=SqlConnection.CreateCommand();
				}
				else	//Use the SqlConnection and SqlTransaction provided
				{	SqlConnection=null;
					// A caller-supplied connection is used as is, so it must already be open and
					// belongs to the caller.
					SqlCommand=Parameters.SqlConnection.CreateCommand();
				}
				// Applied in both branches; when the caller runs inside a transaction on its
				// connection, the command must carry that transaction.
				SqlCommand.Transaction=Parameters.SqlTransaction;
				SqlCommand.CommandTimeout=Parameters.CommandTimeOut;
				SqlCommand.CommandType=CommandType.StoredProcedure;
				SqlCommand.CommandText="spU_tVente";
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

		private bool DeclareParameters(ref Parameters.spU_tVente Parameters, ref SqlCommand SqlCommand)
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
				// SourceColumn only matters when the command is used with a data adapter;
				// ExecuteNonQuery in this class ignores it.
				WorkParameter.SourceColumn="Ven_GuidID";
				// Input-only, so the caller's values in the Parameters object are not changed by
				// the call.
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_GuidID!=null)			
					WorkParameter.Value=Parameters._Ven_GuidID;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_StrNomClient",SqlDbType.VarChar,255);
				WorkParameter.SourceColumn="Ven_StrNomClient";
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_StrNomClient!=null)			
					WorkParameter.Value=Parameters._Ven_StrNomClient;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_DatVente",SqlDbType.DateTime,16);
				WorkParameter.SourceColumn="Ven_DatVente";
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_DatVente!=null)			
					WorkParameter.Value=Parameters._Ven_DatVente;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_StrProduit",SqlDbType.VarChar,255);
				WorkParameter.SourceColumn="Ven_StrProduit";
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_StrProduit!=null)			
					WorkParameter.Value=Parameters._Ven_StrProduit;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_LngQuantite",SqlDbType.Int,4);
				WorkParameter.SourceColumn="Ven_LngQuantite";
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_LngQuantite!=null)			
					WorkParameter.Value=Parameters._Ven_LngQuantite;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@Ven_LngStatus",SqlDbType.Int,4);
				WorkParameter.SourceColumn="Ven_LngStatus";
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Ven_LngStatus!=null)			
					WorkParameter.Value=Parameters._Ven_LngStatus;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				// A bit parameter with no SourceColumn; a null _ConsiderNull is sent as SQL NULL
				// like the other inputs.
				WorkParameter=new SqlParameter("@ConsiderNull",SqlDbType.Bit,1);
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._ConsiderNull!=null)			
					WorkParameter.Value=Parameters._ConsiderNull;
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

		private bool RetrieveParameters(ref Parameters.spU_tVente Parameters, ref SqlCommand SqlCommand)
		{
			try
			{	//Retrieve output parameters
				// The return value is the only result read back; SQL NULL is stored as null.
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
		public bool Execute(ref Parameters.spU_tVente Parameters)
		{
			SqlConnection SqlConnection=null;
			SqlCommand SqlCommand=null;
			bool result=false;
			try
			{
				//Initialize the SqlConnection
				Parameters.errorSource=ErrorSourceEnum.Err1_ConnectionInitialization;
				// A false result means the exception is already stored; the early return still
				// runs finally, which leaves ErrorSource at the failing stage.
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
				// A SqlException here leaves ErrorSource at Err4_QueryExecution; any other
				// exception sets Err6_Other.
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
				// Only when every stage succeeded does ErrorSource return to Err0_NoError; earlier
				// exception fields are not cleared here.
				if (result)
					Parameters.errorSource=ErrorSourceEnum.Err0_NoError;
			}
			return result;
		}
	}
}
