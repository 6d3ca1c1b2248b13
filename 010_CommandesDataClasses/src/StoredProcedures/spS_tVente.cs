using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Xml;

namespace Commandes.DataClasses.StoredProcedures
{
	/// <summary>
	/// Cette classe permet de lancer la procedure en SQL
	/// </summary>
	public class spS_tVente: System.MarshalByRefObject,System.IDisposable
	{

		#region Fields - Constructor - Destructor

		/// <summary>
		/// Never assigned in the shown code, so the connection string falls back from the
		/// parameters straight to the registry.
		/// </summary>
		private string ConnectionString="";

		public spS_tVente()
		{

		}

		#endregion


		#region Implementation of the IDisposable interface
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
		protected void Finalize()
		{
			Dispose(false);
		}

		#endregion

		#region Method: InitializeConnection

		private bool InitializeConnection(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, out System.Data.SqlClient.SqlConnection SqlConnection, out System.Data.SqlClient.SqlCommand SqlCommand)
		{
			try
			{
				//Initialize the Connection, the Command and set theire properties
				if(Parameters.SqlConnection==null)
				{
					string ConnectionStringComplete;
					// A null ConnectionString is not equal to "", so a null value is passed to
					// SqlConnection as it is and never reaches the fallbacks below.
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

					// The registry lookup can also return "", and this check stops the call before
					// any connection is made.
					if(ConnectionStringComplete == "")
						throw new System.ArgumentException("The connection string cannot be empty.","ConnectionString");
								
					// Set here so that a failure while opening the connection is reported as Err3
					// and not as Err1.
					Parameters.errorSource = ErrorSourceEnum.Err3_ConnectionOpening;
					SqlConnection = new SqlConnection(ConnectionStringComplete);
					SqlConnection.Open();
					SqlCommand = SqlConnection.CreateCommand();
				}
				else
				{
					// A null connection returned here tells the callers they do not own the
					// connection and must not close it.
					SqlConnection= null;
					SqlCommand = Parameters.SqlConnection.CreateCommand();
				}
					
				SqlCommand.Transaction = Parameters.SqlTransaction;
				SqlCommand.CommandTimeout = Parameters.CommandTimeOut;
				SqlCommand.CommandType = CommandType.StoredProcedure;
				SqlCommand.CommandText = "spS_tVente";
							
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

		private bool DeclareParameters(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
		{
			try
			{
				// The return value is declared first and with direction ReturnValue. It is only
				// filled once every result set has been read.
				System.Data.SqlClient.SqlParameter Parameter = new System.Data.SqlClient.SqlParameter("@RETURN_VALUE",System.Data.SqlDbType.Int,4);
						Parameter.Direction = System.Data.ParameterDirection.ReturnValue;
						Parameter.IsNullable=true;
						Parameter.Value=System.DBNull.Value;
						SqlCommand.Parameters.Add(Parameter);
                        
					Parameter = new System.Data.SqlClient.SqlParameter("@Ven_GuidID",System.Data.SqlDbType.VarBinary,16);
					// SourceColumn only matters when this command is used with a DataAdapter
					// update. Calls made directly pass the Value.
					Parameter.SourceColumn = "Ven_GuidID";
						Parameter.Direction = System.Data.ParameterDirection.Input;
					// A null input becomes DBNull, so the procedure receives SQL NULL and is not
					// left without the parameter.
					if(Parameters._Ven_GuidID!=null)
						Parameter.Value=Parameters._Ven_GuidID;
					else
					{
						Parameter.IsNullable=true;
						Parameter.Value=System.DBNull.Value;
					}
			SqlCommand.Parameters.Add(Parameter);

					Parameter = new System.Data.SqlClient.SqlParameter("@ReturnXML",System.Data.SqlDbType.Bit,1);
					Parameter.Direction = System.Data.ParameterDirection.Input;
					if(Parameters._ReturnXML!=null)
						Parameter.Value=Parameters._ReturnXML;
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

		private bool RetrieveParameters(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
		{
			try
			{
				// A DBNull return value is stored as null, so the caller sees null and not DBNull.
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
		public bool Execute(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, out System.Data.SqlClient.SqlDataReader SqlDataReader)
		{
			System.Data.SqlClient.SqlConnection SqlConnection=null;
			System.Data.SqlClient.SqlCommand SqlCommand=null;
			bool Ret = false;
			SqlDataReader = null;

			try
			{
				// Forces the procedure to return rows rather than XML for this overload.
				Parameters._ReturnXML=false;
				
				Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
				Ret = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
				Ret= DeclareParameters(ref Parameters,ref SqlCommand);
				if(Ret==false)
					return false;
		
				Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
				// The reader holds its connection open. A connection opened here closes with the
				// reader, so the caller must close the reader when done.
				SqlDataReader = SqlCommand.ExecuteReader(SqlConnection!=null ? CommandBehavior.CloseConnection : CommandBehavior.Default);

				// The return value cannot be read while the reader is open, so reading
				// _RETURN_VALUE on this instance throws from now on.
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
				Parameters.errorSource = ErrorSourceEnum.Err6_Other;
			}
			finally
			{
				// Disposing the command does not close the reader that is already open.
				if(SqlCommand!=null) SqlCommand.Dispose();

				// Without a reader, nothing else closes a connection opened here.
				if(Ret==false && SqlConnection!=null) SqlConnection.Close();
								
				// Reached on early returns too; in that case Ret is false and the failing step's
				// errorSource stays in place.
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
		public bool Execute(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, ref System.Data.DataSet Dataset)
		{
			System.Data.SqlClient.SqlConnection SqlConnection=null;
			System.Data.SqlClient.SqlCommand SqlCommand=null;
			System.Data.SqlClient.SqlDataAdapter SqlDataAdapter=null;
			bool Ret = false;
			// A DataSet passed in by the caller is filled further and not replaced. A null one is
			// created here.
			if(Dataset == null) Dataset = new DataSet();

			try
			{
				Parameters._ReturnXML=false;
				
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
				// Results go into a table named after the procedure. Extra result sets become
				// spS_tVente1, spS_tVente2 and so on.
				SqlDataAdapter.Fill(Dataset,"spS_tVente");
				SqlDataAdapter.Dispose();

				// Read after Fill, because by then every result set has been read and the return
				// value has arrived.
				Parameters.errorSource = ErrorSourceEnum.Err5_ParametersRetrieval;
				Ret = RetrieveParameters(ref Parameters,ref SqlCommand);
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				// On failure the caller's DataSet reference is set to null, including one the
				// caller passed in.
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
								
				// Closes only a connection this method opened.
				if(SqlConnection!=null && SqlConnection.State==ConnectionState.Open) SqlConnection.Close();

				if(Ret == true)
					Parameters.errorSource = ErrorSourceEnum.Err0_NoError;
			}

			return Ret;
		}

		#endregion


		#region Method: Execute Xml String

		/// <summary>
		/// Cette m&eacute;thode execute la procedure stockee et retour un string de type XML
		/// </summary>
		/// <param name="XML">Le r&eacute;sultat retourne par la procedure stockee</param>
		/// <param name="Parameters">Les Parametres en entree et en sortie</param>
		/// <returns>Indique si l'execution de la procedure stockee c'est bien passee</returns>
		public bool Execute(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, ref string XML)
		{
			System.Data.SqlClient.SqlConnection SqlConnection=null;
			System.Data.SqlClient.SqlCommand SqlCommand=null;
			bool Ret = false;
			System.Xml.XmlReader XmlReader = null;
			XML = "";

			try
			{
				Parameters._ReturnXML=true;
				Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
				Ret = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
				Ret= DeclareParameters(ref Parameters,ref SqlCommand);
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
				// Read through XmlReader, since SqlClient need not return an XmlTextReader.
				XmlReader = SqlCommand.ExecuteXmlReader();

				if(XmlReader!=null)
				{
					XmlReader.MoveToContent();
					System.Text.StringBuilder Sb = new System.Text.StringBuilder();
				
					// ReadOuterXml moves past each element, so several top-level fragments are
					// joined together. For example, <a/><b/> becomes "<a/><b/>".
					while(!XmlReader.EOF)
						Sb.Append(XmlReader.ReadOuterXml());
				
					XML = Sb.ToString();
					Sb = null;
					XmlReader.Close();
				}

				// The reader has been closed at this point, so the return value is available.
				Parameters.errorSource = ErrorSourceEnum.Err5_ParametersRetrieval;
				Ret = RetrieveParameters(ref Parameters,ref SqlCommand);
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				Parameters.sqlException = SqlException;
				Ret = false;
			}
			catch(System.Exception Exception)
			{
				Parameters.otherException = Exception;
				Ret = false;
				Parameters.errorSource = ErrorSourceEnum.Err6_Other;
			}
			finally
			{
				// The reader must be closed before the connection is closed.
				if(XmlReader!=null && XmlReader.ReadState != System.Xml.ReadState.Closed) 
					XmlReader.Close();

				if(SqlCommand!=null) SqlCommand.Dispose();

				if(SqlConnection!=null && SqlConnection.State==ConnectionState.Open) SqlConnection.Close();

				if(Ret == true)
					Parameters.errorSource = ErrorSourceEnum.Err0_NoError;
			}

			return Ret;
		}

		#endregion


		#region Method: Execute Xml Reader

		/// <summary>
		/// Cette m&eacute;thode execute la procedure stockee et retour un objet XmlReader
		/// </summary>
		/// <param name="XmlReader">Le r&eacute;sultat retourne par la procedure stockee</param>
		/// <param name="Parameters">Les Parametres en entree et en sortie</param>
		/// <returns>Indique si l'execution de la procedure stockee c'est bien passee</returns>
		public bool Execute(ref Commandes.DataClasses.Parameters.spS_tVente Parameters, out System.Xml.XmlReader XmlReader)
		{
			System.Data.SqlClient.SqlConnection SqlConnection=null;
			System.Data.SqlClient.SqlCommand SqlCommand=null;
			bool Ret = false;
			XmlReader = null;

			try
			{
				Parameters._ReturnXML=true;
				Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
				Ret = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
				Ret= DeclareParameters(ref Parameters,ref SqlCommand);
				if(Ret==false)
					return false;

				Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
				// Like the SqlDataReader overload, this one leaves the connection open for the
				// reader, and the caller must close the reader, which closes a connection opened here.
				XmlReader = SqlCommand.ExecuteXmlReader();
				if(SqlConnection!=null) XmlReader = new ConnectionXmlReader(XmlReader, SqlConnection);

				Parameters.SetReturnValueAvailable(false);
			}
			catch(System.Data.SqlClient.SqlException SqlException)
			{
				Parameters.sqlException = SqlException;
				Ret = false;
			}
			catch(System.Exception Exception)
			{
				Parameters.otherException = Exception;
				Ret = false;
				Parameters.errorSource = ErrorSourceEnum.Err6_Other;
			}
			finally
			{
				if(SqlCommand!=null) SqlCommand.Dispose();

				if(Ret==false && SqlConnection!=null) SqlConnection.Close();
								
				if(Ret == true)
					Parameters.errorSource = ErrorSourceEnum.Err0_NoError;
			}

			return Ret;
		}

		#endregion


		#region Fields

		[Serializable()]
		public class Fields
		{
			public Fields()
			{
			}

			/// <summary>
			/// Cette classe contient le nom de la colonne, le l'index de la colonne, le "model" de retour et le type SQL renvoyé par spS_tVente
			/// </summary>
			public class Ven_GuidID
			{
				/// <summary>
				/// The index must match the column order of the procedure's result set.
				/// </summary>
				public const string ColumnName = "Ven_GuidID";
				public const int ColumnIndex = 0;

			}

			/// <summary>
			/// Cette classe contient le nom de la colonne, le l'index de la colonne, le "model" de retour et le type SQL renvoyé par spS_tVente
			/// </summary>
			public class Ven_StrNomClient
			{
				public const string ColumnName = "Ven_StrNomClient";
				public const int ColumnIndex = 1;

			}

			/// <summary>
			/// Cette classe contient le nom de la colonne, le l'index de la colonne, le "model" de retour et le type SQL renvoyé par spS_tVente
			/// </summary>
			public class Ven_DatVente
			{
				public const string ColumnName = "Ven_DatVente";
				public const int ColumnIndex = 2;

			}

			/// <summary>
			/// Cette classe contient le nom de la colonne, le l'index de la colonne, le "model" de retour et le type SQL renvoyé par spS_tVente
			/// </summary>
			public class Ven_StrProduit
			{
				public const string ColumnName = "Ven_StrProduit";
				public const int ColumnIndex = 3;

			}

			/// <summary>
			/// Cette classe contient le nom de la colonne, le l'index de la colonne, le "model" de retour et le type SQL renvoyé par spS_tVente
			/// </summary>
			public class Ven_LngQuantite
			{
				public const string ColumnName = "Ven_LngQuantite";
				public const int ColumnIndex = 4;

			}

			/// <summary>
			/// Cette classe contient le nom de la colonne, le l'index de la colonne, le "model" de retour et le type SQL renvoyé par spS_tVente
			/// </summary>
			public class Ven_LngStatus
			{
				public const string ColumnName = "Ven_LngStatus";
				public const int ColumnIndex = 5;

			}
		}

		#endregion

	}
}
