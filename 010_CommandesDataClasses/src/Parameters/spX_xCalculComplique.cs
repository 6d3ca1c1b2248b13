/*
 * Holds two inputs, the return value, connection settings and error state for one call of the
 * stored procedure spX_xCalculComplique. It follows the same pattern as the other parameter
 * classes: object-typed inputs, a return value that is read-only from outside but set through an
 * internal method, and a Reset that clears values and errors while keeping connection settings.
 */
using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{	
	/// <summary>
	/// Store Procedure Parameters
	/// </summary>
	[Serializable()]
	public class spX_xCalculComplique : MarshalByRefObject, IDisposable, IErrorInformation
	{
		// Input Parameters (declared as private variables)
		private object _InternalNbA=null;
		/// <summary>
		/// Both inputs are stored as object with no type check, so whatever is assigned is kept as
		/// is.
		/// </summary>
		private object _InternalDate=null;
		// RETURN value parameter (declared as private variables)
		private object _InternalRETURN_VALUE=null;
		// Variables used for error information containment (declared as internal)
		internal SqlException sqlException=null;
		internal Exception otherException=null;

		public string StoredProcedureName
		{	get
			{	return "spX_xCalculComplique";
			}
		}
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Clears inputs, return value, errors, connection string and transaction reference; the
		/// SqlConnection reference, timeout and ErrorSource are untouched and nothing is closed.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing)
			{
				_InternalRETURN_VALUE=null;
				_InternalNbA=null;
				_InternalDate=null;
				sqlException=null;
				otherException=null;
				connectionString=null;
				sqlTransaction=null;
			}
		}
		protected void Finalize() {Dispose(false);}
		public string StoredProcedure
		{	get
			{	return "spX_xCalculComplique";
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
			_InternalNbA=null;
			_InternalDate=null;
			// ErrorSource goes back to Err0_NoError, but connection settings survive Reset.
			errorSource=ErrorSourceEnum.Err0_NoError;
			sqlException=null;
			otherException=null;
		}

		// Variables used for connection settings containment
		private SqlTransaction sqlTransaction=null;
		private SqlConnection sqlConnection=null;
		private int commandTimeOut =30;
		private string connectionString;
		internal ErrorSourceEnum errorSource=ErrorSourceEnum.Err0_NoError;
		public SqlTransaction SqlTransaction
		{	get
			{	return sqlTransaction;
			}
			set
			{	sqlTransaction=value;
			}
		}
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
				// Values of zero or below fall back to 30, so 0 never reaches a command as an
				// unlimited timeout.
				if (commandTimeOut <=0) commandTimeOut=30;
			}
		}
		public object _RETURN_VALUE
		{	get
			{	return _InternalRETURN_VALUE;
			}
		}
		/// <summary>
		/// Internal setter pairs with the read-only _RETURN_VALUE property, so only this assembly
		/// can store the result.
		/// </summary>
		internal void setRETURN_VALUE(object value)
		{	_InternalRETURN_VALUE=value;
		}
		public object _NbA
		{	get
			{	return _InternalNbA;
			}
			set
			{	_InternalNbA=value;
			}
		}
		public object _Date
		{	get
			{	return _InternalDate;
			}
			set
			{	_InternalDate=value;
			}
		}
	}
}
