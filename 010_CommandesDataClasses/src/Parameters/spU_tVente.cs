/*
 * Holds the inputs, return value, connection settings and error state for one call of the
 * spU_tVente stored procedure. The executor class of the same name reads the inputs, writes back
 * the return value and records where and why a call failed. Callers set the object-typed inputs,
 * either a connection string or an open SqlConnection with its SqlTransaction, and the timeout.
 * After Execute they read _RETURN_VALUE, ErrorSource, SqlException and OtherException. Reset
 * clears values and errors but keeps connection settings, so one object can be reused across
 * calls.
 */
using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{	
	/// <summary>
	/// Store Procedure Parameters
	/// </summary>
	[Serializable()]
	public class spU_tVente : MarshalByRefObject, IDisposable, IErrorInformation
	{
		// Input Parameters (declared as private variables)
		private object _InternalVen_GuidID=null;
		private object _InternalVen_StrNomClient=null;
		private object _InternalVen_DatVente=null;
		private object _InternalVen_StrProduit=null;
		private object _InternalVen_LngQuantite=null;
		private object _InternalVen_LngStatus=null;
		private object _InternalConsiderNull=null;
		// RETURN value parameter (declared as private variables)
		private object _InternalRETURN_VALUE=null;
		// Variables used for error information containment (declared as internal)
		internal SqlException sqlException=null;
		/// <summary>
		/// The executor sets these through internal access and Execute never clears them, so an
		/// exception from an earlier failed call stays until Reset or Dispose.
		/// </summary>
		internal Exception otherException=null;

		public string StoredProcedureName
		{	get
			{	return "spU_tVente";
			}
		}
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Dispose(true) drops the parameter values, errors, connection string and transaction
		/// reference. The SqlConnection reference, timeout and ErrorSource are left as they are,
		/// and nothing is closed or rolled back here.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing)
			{
				_InternalRETURN_VALUE=null;
				_InternalVen_GuidID=null;
				_InternalVen_StrNomClient=null;
				_InternalVen_DatVente=null;
				_InternalVen_StrProduit=null;
				_InternalVen_LngQuantite=null;
				_InternalVen_LngStatus=null;
				_InternalConsiderNull=null;
				sqlException=null;
				otherException=null;
				connectionString=null;
				sqlTransaction=null;
			}
		}
		protected void Finalize() {Dispose(false);}
		/// <summary>
		/// Returns the same name as StoredProcedureName.
		/// </summary>
		public string StoredProcedure
		{	get
			{	return "spU_tVente";
			} 
		}
		public ErrorSourceEnum ErrorSource
		{	get
			{	return errorSource;
			} 
		}

		public void Reset()
		// Clear ALL parameter Values
		{
			_InternalRETURN_VALUE=null;
			_InternalVen_GuidID=null;
			_InternalVen_StrNomClient=null;
			_InternalVen_DatVente=null;
			_InternalVen_StrProduit=null;
			_InternalVen_LngQuantite=null;
			_InternalVen_LngStatus=null;
			_InternalConsiderNull=null;
			// Only values and error state are cleared; SqlConnection, SqlTransaction,
			// ConnectionString and CommandTimeOut are kept for the next call.
			errorSource=ErrorSourceEnum.Err0_NoError;
			sqlException=null;
			otherException=null;
		}

		// Variables used for connection settings containment
		private SqlTransaction sqlTransaction=null;
		private SqlConnection sqlConnection=null;
		private int commandTimeOut =30;
		private string connectionString;
		/// <summary>
		/// The executor writes this before each stage, so after a failure it names the stage that
		/// was running.
		/// </summary>
		internal ErrorSourceEnum errorSource=ErrorSourceEnum.Err0_NoError;
		public SqlTransaction SqlTransaction
		{	get
			{	return sqlTransaction;
			}
			set
			{	sqlTransaction=value;
			}
		}
		/// <summary>
		/// When set, the executor runs the command on this connection and never opens or closes it,
		/// so the caller owns it and must have it open.
		/// </summary>
		public SqlConnection SqlConnection
		{	get
			{	return sqlConnection;
			}
			set
			{	sqlConnection=value;
			}
		}
		public SqlException SqlException
		{	get
			{	return sqlException;
			}
		}
		public Exception OtherException
		{	get
			{	return otherException;
			}
		}
		/// <summary>
		/// The executor reads this only when SqlConnection is null; a null or empty value makes it
		/// fall back to the registry connection string.
		/// </summary>
		public string ConnectionString
		{	get
			{	return connectionString;
			}
			set
			{	connectionString=value;
			}
		}
		public int CommandTimeOut
		{	get
			{	return commandTimeOut;
			}
			set
			{	commandTimeOut =value;
				// Any value of zero or below becomes 30. For example 0 gives 30 instead of the
				// unlimited wait that SqlCommand.CommandTimeout 0 would mean, while 45 stays 45.
				if (commandTimeOut <=0) commandTimeOut=30;
			}
		}
		public object _RETURN_VALUE
		{	get
			{	return _InternalRETURN_VALUE;
			}
		}
		/// <summary>
		/// Internal, so only code in this assembly such as the executor can store the return value;
		/// callers read it through _RETURN_VALUE, which is null when the procedure returned SQL
		/// NULL.
		/// </summary>
		internal void setRETURN_VALUE(object value)
		{	_InternalRETURN_VALUE=value;
		}
		public object _Ven_GuidID
		{	get
			{	return _InternalVen_GuidID;
			}
			set
			{	_InternalVen_GuidID=value;
			}
		}
		public object _Ven_StrNomClient
		{	get
			{	return _InternalVen_StrNomClient;
			}
			set
			{	_InternalVen_StrNomClient=value;
			}
		}
		public object _Ven_DatVente
		{	get
			{	return _InternalVen_DatVente;
			}
			set
			{	_InternalVen_DatVente=value;
			}
		}
		public object _Ven_StrProduit
		{	get
			{	return _InternalVen_StrProduit;
			}
			set
			{	_InternalVen_StrProduit=value;
			}
		}
		public object _Ven_LngQuantite
		{	get
			{	return _InternalVen_LngQuantite;
			}
			set
			{	_InternalVen_LngQuantite=value;
			}
		}
		public object _Ven_LngStatus
		{	get
			{	return _InternalVen_LngStatus;
			}
			set
			{	_InternalVen_LngStatus=value;
			}
		}
		public object	_ConsiderNull
		{	get
			{	return _InternalConsiderNull;
			}
			set
			{	_InternalConsiderNull=value;
			}
		}
	}
}
