/*
 * Runs the spS_tVente_Display stored procedure and returns its result either as an open
 * SqlDataReader or as a filled DataSet. A parameter object from Commandes.DataClasses.Parameters
 * carries the inputs, the connection settings and the error state. Each Execute overload calls
 * InitializeConnection, then DeclareParameters, then runs the command. Along the way it advances
 * Parameters.errorSource stage by stage, so a failure shows where it stopped. Exceptions are
 * caught and stored on the parameter object rather than thrown. A connection this class opens is
 * closed here or by the reader, while a connection supplied on the parameter object is left open.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
	/// <summary>
	/// Cette classe permet de lancer la procedure en SQL
	/// </summary>
	public class spS_tVente_Display: System.MarshalByRefObject,System.IDisposable
	{

		#region Fields - Constructor - Destructor

		/// <summary>
		/// Fallback connection string, consulted only when Parameters.ConnectionString is empty and
		/// before the registry lookup.
		/// </summary>
		private string ConnectionString="";

		public spS_tVente_Display()
		{

		}

		#endregion


		#region Implementation of the IDisposable interface
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// The class holds no disposable resources, so there is nothing to release in either
		/// branch.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing) 
			{
			}
		}
		protected void Finalize()
		{
			Dispose(false);
		}

		#endregion

		#region Method: InitializeConnection

		/// <summary>
		/// Returns true with a ready command, or false with both outs null and the exception stored
		/// on Parameters. The SqlConnection out is non-null only when this method opened it;
		/// callers rely on that to decide whether they must close it. Example: with both connection
		/// strings empty, the registry value is used.
		/// </summary>
		private bool InitializeConnection(ref Commandes.DataClasses.Parameters.spS_tVente_Display Parameters, out System.Data.SqlClient.SqlConnection SqlConnection, out System.Data.SqlClient.SqlCommand SqlCommand)
		{
			try
			{
				//Initialize the Connection, the Command and set theire properties
				if(Parameters.SqlConnection==null)
				{
					string ConnectionStringComplete;
					if(Parameters.ConnectionString=="")
					{
						if(this.ConnectionString=="")
						{
							ConnectionStringComplete = Information.GetConnectionStringFromRegistry();
						}
						else
						{
							ConnectionStringComplete=this.ConnectionString;
						}
															
					}
					else
					{
						ConnectionStringComplete = Parameters.ConnectionString;
					}

					if(ConnectionStringComplete == "")
						throw new System.ArgumentException("The connection string cannot be empty.","ConnectionString");
								
					// Set just before opening, so a failure to open reports Err3 rather than the
					// caller's Err1.
					Parameters.errorSource = ErrorSourceEnum.Err3_ConnectionOpening;
					SqlConnection = new SqlConnection(ConnectionStringComplete);
					SqlConnection.Open();
					SqlCommand = SqlConnection.CreateCommand();
				}
				else
				{
					// A null out marks the caller's connection as not owned here, so no Execute
					// overload ever closes it.
					SqlConnection= null;
					SqlCommand = Parameters.SqlConnection.CreateCommand();
				}
					
				SqlCommand.Transaction = Parameters.SqlTransaction;
				// Always positive, because the CommandTimeOut setter turns values of zero or below
				// into 30.
				SqlCommand.CommandTimeout = Parameters.CommandTimeOut;
				SqlCommand.CommandType = CommandType.StoredProcedure;
				SqlCommand.CommandText = "spS_tVente_Display";
							
				return true;
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				SqlConnection = null;
				SqlCommand = null;
				Parameters.sqlException = SqlException;
				return false;
			}
			catch(System.Exception Exception)
			{
				SqlConnection = null;
				SqlCommand = null;
				Parameters.otherException = Exception;
				return false;
			}
		}

		#endregion


		#region Method: DeclareParameters

		private bool DeclareParameters(ref Commandes.DataClasses.Parameters.spS_tVente_Display Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
		{
			try
			{
				// Declared first so RetrieveParameters can later find it by name; it stays DBNull
				// until the procedure runs.
				System.Data.SqlClient.SqlParameter Parameter = new System.Data.SqlClient.SqlParameter("@RETURN_VALUE",System.Data.SqlDbType.Int,4);
						Parameter.Direction = System.Data.ParameterDirection.ReturnValue;
						Parameter.IsNullable=true;
						Parameter.Value=System.DBNull.Value;
						SqlCommand.Parameters.Add(Parameter);
                        
					Parameter = new System.Data.SqlClient.SqlParameter("@Ven_GuidID",System.Data.SqlDbType.VarBinary,16);
					// SourceColumn matters only when an adapter maps DataSet columns to this
					// parameter, not for Fill.
					Parameter.SourceColumn = "Ven_GuidID";
						Parameter.Direction = System.Data.ParameterDirection.Input;
					// A null input is sent as DBNull; any other object is passed through
					// unchanged, and the declared size of 16 caps the binary length.
					if(Parameters._Ven_GuidID!=null)
						Parameter.Value=Parameters._Ven_GuidID;
					else
					{
						Parameter.IsNullable=true;
						Parameter.Value=System.DBNull.Value;
					}
			SqlCommand.Parameters.Add(Parameter);

			return true;
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				Parameters.sqlException = SqlException;
				return false;
			}
			catch(System.Exception Exception)
			{
				Parameters.otherException = Exception;
				return false;
			}
		}

		#endregion


		#region Method: RetrieveParameters

		private bool RetrieveParameters(ref Commandes.DataClasses.Parameters.spS_tVente_Display Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
		{
			try
			{
				// DBNull is mapped to null, so _RETURN_VALUE yields null when the procedure
				// returned nothing.
				if(SqlCommand.Parameters["@RETURN_VALUE"].Value!= System.DBNull.Value) Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value); else Parameters.setRETURN_VALUE(null); 
				return true;
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				Parameters.sqlException = SqlException;
				return false;
			}
			catch(System.Exception Exception)
			{
				Parameters.otherException = Exception;
				return false;
			}
		}

		#endregion


		#region Method: Execute Command

		/// <summary>
		/// Cette m&eacute;thode execute la procedure stockee et retour un SqlDataReader
		/// </summary>
		/// <param name="SqlDataReader">Le r&eacute;sultat retourne par La procedure stockee</param>
		/// <param name="Parameters">Les Parametres en entree et en sortie</param>
		/// <returns>Indique si l'execution de la procedure stockee c'est bien passee</returns>
		public bool Execute(ref Commandes.DataClasses.Parameters.spS_tVente_Display Parameters, out System.Data.SqlClient.SqlDataReader SqlDataReader)
		{
			System.Data.SqlClient.SqlConnection SqlConnection=null;
			System.Data.SqlClient.SqlCommand SqlCommand=null;
			bool Ret = false;
			SqlDataReader = null;

			try
			{
				
				Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
				Ret = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
				// An early return still runs the finally block below.
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
				Ret= DeclareParameters(ref Parameters,ref SqlCommand);
				if(Ret==false)
					return false;
		
				Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
				// CloseConnection is requested only for a connection opened here, so closing the
				// reader also closes that connection. The caller must close the reader; a
				// caller-supplied connection stays open.
				SqlDataReader = SqlCommand.ExecuteReader(SqlConnection!=null ? CommandBehavior.CloseConnection : CommandBehavior.Default);

				// Return values arrive only after the reader is closed, so the _RETURN_VALUE
				// getter throws from this point on.
				Parameters.SetReturnValueAvailable(false);
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				SqlDataReader = null;
				Parameters.sqlException = SqlException;
				Ret = false;
			}
			catch(System.Exception Exception)
			{
				SqlDataReader = null;
				Parameters.otherException = Exception;
				Ret = false;
				// Only non-SQL exceptions are relabelled Err6; a SqlException keeps the stage it
				// happened in, such as Err4 for the execution.
				Parameters.errorSource = ErrorSourceEnum.Err6_Other;
			}
			finally
			{
				if(SqlCommand!=null) SqlCommand.Dispose();

				// Without a reader, nothing else would close a connection opened here.
				if(Ret==false && SqlConnection!=null) SqlConnection.Close();
								
				// Only success resets errorSource to Err0; on failure the last stage stays visible
				// to the caller.
				if(Ret == true)
					Parameters.errorSource = ErrorSourceEnum.Err0_NoError;
			}

			return Ret;
		}

		#endregion


		#region Method: Execute Dataset

		/// <summary>
		/// Cette m&eacute;thode execute la procedure stockee et retour un Dataset
		/// </summary>
		/// <param name="Dataset">Le r&eacute;sultat retourne par La procedure stockee</param>
		/// <param name="Parameters">Les Parametres en entree et en sortie</param>
		/// <returns>Indique si l'execution de la procedure stockee c'est bien passee</returns>
		public bool Execute(ref Commandes.DataClasses.Parameters.spS_tVente_Display Parameters, ref System.Data.DataSet Dataset)
		{
			System.Data.SqlClient.SqlConnection SqlConnection=null;
			System.Data.SqlClient.SqlCommand SqlCommand=null;
			System.Data.SqlClient.SqlDataAdapter SqlDataAdapter=null;
			bool Ret = false;
			// The caller's DataSet is filled in place, but on failure the ref is set to null.
			if(Dataset == null) Dataset = new DataSet();

			try
			{
				Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
				Ret = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
				Ret= DeclareParameters(ref Parameters,ref SqlCommand);
				if(Ret==false)
					return false;
		

				Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
				SqlDataAdapter = new System.Data.SqlClient.SqlDataAdapter();
				SqlDataAdapter.SelectCommand=SqlCommand;
				// The first result set lands in table "spS_tVente_Display"; any further result
				// sets get numbered names such as "spS_tVente_Display1".
				SqlDataAdapter.Fill(Dataset,"spS_tVente_Display");
				SqlDataAdapter.Dispose();

				Parameters.errorSource = ErrorSourceEnum.Err5_ParametersRetrieval;
				// Fill has already closed its reader, so the return value is populated and can be
				// copied here.
				Ret = RetrieveParameters(ref Parameters,ref SqlCommand);
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				Dataset = null;
				Parameters.sqlException = SqlException;
				Ret = false;
			}
			catch(System.Exception Exception)
			{
				Dataset = null;
				Parameters.otherException = Exception;
				Ret = false;
				Parameters.errorSource = ErrorSourceEnum.Err6_Other;
			}
			finally
			{
				if(SqlCommand!=null) SqlCommand.Dispose();
								
				// Only a connection opened here is closed.
				if(SqlConnection!=null && SqlConnection.State==ConnectionState.Open) SqlConnection.Close();

				if(Ret == true)
					Parameters.errorSource = ErrorSourceEnum.Err0_NoError;
			}

			return Ret;
		}

		#endregion


		#region Fields

		/// <summary>
		/// Each nested class gives a result column's name and ordinal; for example,
		/// reader.GetValue(Fields.Display.ColumnIndex) reads column 1.
		/// </summary>
		[Serializable()]
		public class Fields
		{
			public Fields()
			{
			}

			public class ID1
			{
				public const string ColumnName = "ID1";
				public const int ColumnIndex = 0;

			}

			public class Display
			{
				public const string ColumnName = "Display";
				public const int ColumnIndex = 1;

			}
		}

		#endregion

	}
}
