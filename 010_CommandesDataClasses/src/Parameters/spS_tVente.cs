using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{
	/// <summary>
	/// La classe Parameters représentant les paramètres de la procedure stockee spS_tVente
	/// </summary>
	[Serializable()]
	public class spS_tVente: System.MarshalByRefObject,System.IDisposable, IErrorInformation
	{
		#region Attributes & constructor
		
		/// <summary>
		/// Set when a step fails with a SqlException; Reset and Dispose clear it, but a later
		/// successful Execute leaves it in place.
		/// </summary>
		internal System.Data.SqlClient.SqlException sqlException; 
		/// <summary>
		/// Set when a step fails with any other exception; it stays until Reset or Dispose, like
		/// sqlException.
		/// </summary>
		internal System.Exception otherException;
		/// <summary>
		/// Each Execute sets this before every step, so after a failure it names the step that
		/// failed; it goes back to Err0_NoError only when the call succeeds.
		/// </summary>
		internal ErrorSourceEnum errorSource = ErrorSourceEnum.Err0_NoError;
		private string connectionString; 
		/// <summary>
		/// This transaction is copied onto every command.
		/// </summary>
		private System.Data.SqlClient.SqlTransaction sqlTransaction = null;
		/// <summary>
		/// When this is set, commands are created on this connection and the Execute methods never
		/// open or close it.
		/// </summary>
		private System.Data.SqlClient.SqlConnection sqlConnection = null;
		/// <summary>
		/// Execute calls this with false after returning a live reader, because the return value
		/// only arrives once the reader is closed. Nothing shown sets it back to true, so
		/// _RETURN_VALUE stays blocked on this instance afterwards.
		/// </summary>
		internal void SetReturnValueAvailable(bool Value)
		{
			returnValueAvailable = Value;
		}

		/// <summary>
		/// Timeout in seconds for the command, with 30 as the default.
		/// </summary>
		private int commandTimeOut = 30;
		/// <summary>
		/// Starts as true, so _RETURN_VALUE can be read before any call and returns null then.
		/// </summary>
		private bool returnValueAvailable = true;
		
		public spS_tVente()
		{
			
		}

		#endregion

		#region Properties
		
		/// <summary>
		/// Retour le nom de la procedure stock&eacute;e rattach&eacute;e &agrave; ce DAC
		/// </summary>
		public string StoredProcedureName
		{
			get
			{	
				return "spS_tVente";
			}
		}
		
		
		#region Implementation of the IDisposable interface
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Disposing only drops references; the shared connection is not cleared, closed or
		/// disposed here.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing) 
			{
				_InternalRETURN_VALUE = null;
				_InternalVen_GuidID = null;
				_InternalReturnXML = null;
				sqlException = null;
				otherException = null;
				connectionString = null;
				sqlTransaction = null;
			}
		}
		/// <summary>
		/// This ordinary protected method does not override Object.Finalize, so the runtime never
		/// calls it on its own.
		/// </summary>
		protected void Finalize()
		{
			Dispose(false);
		}
		
		#endregion

		/// <summary>
		/// Retour le nom de la procedure stock&eacute;e rattach&eacute;e &agrave; ce DAC
		/// </summary>
		public string StoredProcedure
		{
			get
			{	
				return "spS_tVente";
			}
		}
		
		
		/// <summary>
		/// Cet indicateur pr&eacute;cise la source de l'erreur &eacute;ventuelle
		/// </summary>
		public ErrorSourceEnum ErrorSource
		{
			get
			{
				return errorSource;
			}
		}
		
		
		/// <summary>
		/// Cette fonction r&eacute;initialise les param&egrave;tres de la procedure stock&eacute; spS_tVente
		/// </summary>
		public void Reset()
		{
			_InternalRETURN_VALUE = null;
			_InternalVen_GuidID = null;
			_InternalReturnXML = null;
			errorSource = ErrorSourceEnum.Err0_NoError;
			sqlException = null;
			otherException = null;
			
		}
		
		
		/// <summary>
		/// SqlTransaction
		/// </summary>
		public System.Data.SqlClient.SqlTransaction SqlTransaction
		{
			get
			{
				return this.sqlTransaction;
			}
			set
			{	
				this.sqlTransaction = value;
			}	
		}
		
		
		/// <summary>
		/// SqlConnection
		/// </summary>
		public System.Data.SqlClient.SqlConnection SqlConnection
		{
			get
			{
				return this.sqlConnection;
			}
			set
			{	
				this.sqlConnection = value;
			}	
		}
		
		
		/// <summary>
		/// L'exception &eacute;ventuelle
		/// </summary>
		public System.Data.SqlClient.SqlException SqlException
		{
			get
			{
				return this.sqlException;
			}
		}
		

		/// <summary>
		/// L'Exception &eacute;ventuelle
		/// </summary>
		public System.Exception OtherException
		{
			get
			{
				return this.otherException;
			}
		}
		
		
		/// <summary>
		/// ConnectionString
		/// </summary>
		public string ConnectionString
		{
			get
			{
				return this.connectionString;
			}
			set
			{	
				this.connectionString = value;
			}	
		}
		
		
		/// <summary>
		/// CommandTimeOut
		/// </summary>
		public int CommandTimeOut
		{
			get
			{
				return this.commandTimeOut;
			}
			set
			{
				this.commandTimeOut = value;
				
				// Zero or a negative value falls back to 30 seconds. This means a caller cannot
				// set 0, which in ADO.NET would mean no time limit.
				if(this.commandTimeOut<=0) this.commandTimeOut = 30;
			}
		}
		

		#region Property _RETURN_VALUE: {ReturnModel=SINGLE, Direction=RETURN, SqlType=INT, ClrType=int, Treatment=None, TypeSqlServer=[int]}
		
		/// <summary>
		/// La valeur de retour de la procedure stockee
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>SINGLE</description></item>
		///	<item>	<term>Direction:</term><description>RETURN</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>INT</description></item>
		///	<item>	<term>NetTypeReal:</term><description>int</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[int]</description></item>
		/// </list>
		/// </summary>
		public object _RETURN_VALUE
		{
			get
			{
				// Throws once an Execute has handed back a SqlDataReader or an XmlReader, because
				// the value has not been read back for those calls.
				if(!returnValueAvailable)
					throw new System.Exception("The stored procedure return value has not been populated !");
					
				return this._InternalRETURN_VALUE;
			}
			
		}

		internal void setRETURN_VALUE(object value)
		{
			_InternalRETURN_VALUE = value;
		}

		private object _InternalRETURN_VALUE;

		#endregion

		
		#region Property _Ven_GuidID: {ReturnModel=NONE, Direction=INPUT, SqlType=VarBinary, ClrType=byte[], Treatment=None, TypeSqlServer=[varbinary](16)}
		
		/// <summary>
		/// src = Ven_GuidID
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>NONE</description></item>
		///	<item>	<term>Direction:</term><description>INPUT</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>VarBinary</description></item>
		///	<item>	<term>NetTypeReal:</term><description>byte[]</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[varbinary](16)</description></item>
		/// </list>
		/// </summary>
		public object _Ven_GuidID
		{
			get
			{
				return _InternalVen_GuidID;	
			}
			// Holds a byte array of at most 16 bytes for a varbinary(16) parameter. Leaving it
			// null sends DBNull.
			set
			{	_InternalVen_GuidID= value;
					
				
			}
		}

		private object _InternalVen_GuidID;

		#endregion

	
		#region Property _ReturnXML: {ReturnModel=NONE, Direction=INPUT, SqlType=Bit, ClrType=System.Boolean, Treatment=None, TypeSqlServer=[bit]}
		
		/// <summary>
		/// src = ReturnXML
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>NONE</description></item>
		///	<item>	<term>Direction:</term><description>INPUT</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>Bit</description></item>
		///	<item>	<term>NetTypeReal:</term><description>System.Boolean</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[bit]</description></item>
		/// </list>
		/// </summary>
		public object _ReturnXML
		{
			get
			{
				return _InternalReturnXML;	
			}
			// Execute overwrites this before every call (false for rows and DataSet, true for
			// XML), so any value set by the caller is lost.
			set
			{	_InternalReturnXML= value;
					
				
			}
		}

		private object _InternalReturnXML;

		#endregion

	
		#endregion
	}
	
}
