using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
	/// <summary>
	/// This class has no public Execute method, so nothing outside it can call its private steps.
	/// </summary>
	public class spX_xCalculComplique : IDisposable
	{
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

		private bool InitializeConnection(ref Parameters.spX_xCalculComplique Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand)
		{
			try
			{	//Initialize the SqlConnection
				if (Parameters.SqlConnection==null)
				{	
					String strConnection;
					// Connection string precedence: the parameters object first, then this class's
					// own field, then the registry.
					if (Parameters.ConnectionString==null || Parameters.ConnectionString=="")
						if (ConnectionString=="")
							strConnection=Information.GetConnectionStringFromRegistry();
						else
							strConnection=ConnectionString;
					else
						strConnection=Parameters.ConnectionString;
					if (strConnection=="")
						throw (new ArgumentException("The connection string cannot be empty.","ConnectionString"));
					// Set before opening so that a failure in Open is reported as a
					// connection-opening error.
					Parameters.errorSource=ErrorSourceEnum.Err3_ConnectionOpening;
					SqlConnection=new SqlConnection(strConnection);
					SqlConnection.Open();
					SqlCommand=SqlConnection.CreateCommand();
				}
				else	//Use the SqlConnection and SqlTransaction provided
				{	SqlConnection=null;
					SqlCommand=Parameters.SqlConnection.CreateCommand();
				}
				// A caller transaction must be attached to the command, or execution on that
				// connection fails.
				SqlCommand.Transaction=Parameters.SqlTransaction;
				SqlCommand.CommandTimeout=Parameters.CommandTimeOut;
				SqlCommand.CommandType=CommandType.StoredProcedure;
				SqlCommand.CommandText="spX_xCalculComplique";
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

		private bool DeclareParameters(ref Parameters.spX_xCalculComplique Parameters, ref SqlCommand SqlCommand)
		{	
			try
			{
				SqlParameter WorkParameter;
				WorkParameter=new SqlParameter("@RETURN_VALUE",SqlDbType.Int,4);
				WorkParameter.Direction=ParameterDirection.ReturnValue;
				WorkParameter.IsNullable=true;
				WorkParameter.Value=DBNull.Value;
				SqlCommand.Parameters.Add(WorkParameter);
				WorkParameter=new SqlParameter("@NbA",SqlDbType.Int,4);
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._NbA!=null)			
					WorkParameter.Value=Parameters._NbA;
				else
				{	WorkParameter.IsNullable=true;
					WorkParameter.Value=DBNull.Value;
				}
				SqlCommand.Parameters.Add(WorkParameter);
				// Sent as a SQL DateTime; null is sent as SQL NULL.
				WorkParameter=new SqlParameter("@Date",SqlDbType.DateTime,16);
				WorkParameter.Direction=ParameterDirection.Input;
				if (Parameters._Date!=null)			
					WorkParameter.Value=Parameters._Date;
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

		/// <summary>
		/// Only the return code is read back; DBNull becomes null.
		/// </summary>
		private bool RetrieveParameters(ref Parameters.spX_xCalculComplique Parameters, ref SqlCommand SqlCommand)
		{
			try
			{	//Retrieve output parameters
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

	}
}
