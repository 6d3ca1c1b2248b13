using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{
	/// <summary>
	/// La classe Parameters représentant les paramètres de la procedure stockee spS_tVente_Display
	/// </summary>
	[Serializable()]
	public class spS_tVente_Display: System.MarshalByRefObject,System.IDisposable, IErrorInformation
	{
		#region Attributes & constructor
		
		internal System.Data.SqlClient.SqlException sqlException; 
		internal System.Exception otherException;
		internal ErrorSourceEnum errorSource = ErrorSourceEnum.Err0_NoError;
		private string connectionString; 
		private System.Data.SqlClient.SqlTransaction sqlTransaction = null;
		private System.Data.SqlClient.SqlConnection sqlConnection = null;
		internal void SetReturnValueAvailable(bool Value)
		{
			returnValueAvailable = Value;
		}

		private int commandTimeOut = 30;
		private bool returnValueAvailable = true;
		
		public spS_tVente_Display()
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
				return "spS_tVente_Display";
			}
		}
		
		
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
				_InternalRETURN_VALUE = null;
				_InternalVen_GuidID = null;
				sqlException = null;
				otherException = null;
				connectionString = null;
				sqlTransaction = null;
			}
		}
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
				return "spS_tVente_Display";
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
		/// Cette fonction r&eacute;initialise les param&egrave;tres de la procedure stock&eacute; spS_tVente_Display
		/// </summary>
		public void Reset()
		{
			_InternalRETURN_VALUE = null;
			_InternalVen_GuidID = null;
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
				
				// Zero or a negative value falls back to 30 seconds, which means a caller cannot
				// set 0 for no time limit.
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
				// Throws after Execute has handed back a SqlDataReader, because the return value
				// is unread at that point.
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
			set
			{	_InternalVen_GuidID= value;
					
				
			}
		}

		private object _InternalVen_GuidID;

		#endregion

	
		#endregion
	}
	
}
