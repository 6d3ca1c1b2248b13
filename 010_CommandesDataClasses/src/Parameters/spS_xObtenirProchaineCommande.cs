using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{
	/// <summary>
	/// La classe Parameters représentant les paramètres de la procedure stockee spS_xObtenirProchaineCommande
	/// </summary>
	[Serializable()]
	public class spS_xObtenirProchaineCommande: System.MarshalByRefObject,System.IDisposable, IErrorInformation
	{
		#region Attributes & constructor
		
		internal System.Data.SqlClient.SqlException sqlException; 
		internal System.Exception otherException;
		internal ErrorSourceEnum errorSource = ErrorSourceEnum.Err0_NoError;
		private string connectionString; 
		private System.Data.SqlClient.SqlTransaction sqlTransaction = null;
		/// <summary>
		/// Unlike the other parameter classes, this one has no returnValueAvailable flag, so
		/// _RETURN_VALUE can always be read.
		/// </summary>
		private System.Data.SqlClient.SqlConnection sqlConnection = null;
		private int commandTimeOut = 30;
		
		public spS_xObtenirProchaineCommande()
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
				return "spS_xObtenirProchaineCommande";
			}
		}
		
		
		#region Implementation of the IDisposable interface
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Clears the inputs and the error state, but leaves the shared connection as it is.
		/// </summary>
		protected void Dispose(bool Disposing)
		{
			if (Disposing) 
			{
				_InternalRETURN_VALUE = null;
				_InternalVen_GuidID = null;
				_InternalVen_StrNomClient = null;
				_InternalVen_DatVente = null;
				_InternalVen_StrProduit = null;
				_InternalVen_LngQuantite = null;
				sqlException = null;
				otherException = null;
				connectionString = null;
				sqlTransaction = null;
			}
		}
		/// <summary>
		/// Not an override of Object.Finalize, so it runs only when called directly.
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
				return "spS_xObtenirProchaineCommande";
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
		/// Cette fonction r&eacute;initialise les param&egrave;tres de la procedure stock&eacute; spS_xObtenirProchaineCommande
		/// </summary>
		public void Reset()
		{
			// Clears every input so that the next call sends NULL for each one unless it is set
			// again.
			_InternalRETURN_VALUE = null;
			_InternalVen_GuidID = null;
			_InternalVen_StrNomClient = null;
			_InternalVen_DatVente = null;
			_InternalVen_StrProduit = null;
			_InternalVen_LngQuantite = null;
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
				
				// Zero or a negative value falls back to 30 seconds.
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
			// Returns null until a call has read the value back.
			get
			{	return this._InternalRETURN_VALUE;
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

	
		#region Property _Ven_StrNomClient: {ReturnModel=NONE, Direction=INPUT, SqlType=NVarChar, ClrType=System.String, Treatment=None, TypeSqlServer=[nvarchar](100)}
		
		/// <summary>
		/// src = Ven_StrNomClient
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>NONE</description></item>
		///	<item>	<term>Direction:</term><description>INPUT</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>NVarChar</description></item>
		///	<item>	<term>NetTypeReal:</term><description>System.String</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[nvarchar](100)</description></item>
		/// </list>
		/// </summary>
		public object _Ven_StrNomClient
		{
			get
			{
				return _InternalVen_StrNomClient;	
			}
			// Declared as nvarchar(100).
			set
			{	_InternalVen_StrNomClient= value;
					
				
			}
		}

		private object _InternalVen_StrNomClient;

		#endregion

	
		#region Property _Ven_DatVente: {ReturnModel=NONE, Direction=INPUT, SqlType=DateTime, ClrType=System.DateTime, Treatment=None, TypeSqlServer=[datetime]}
		
		/// <summary>
		/// src = Ven_DatVente
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>NONE</description></item>
		///	<item>	<term>Direction:</term><description>INPUT</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>DateTime</description></item>
		///	<item>	<term>NetTypeReal:</term><description>System.DateTime</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[datetime]</description></item>
		/// </list>
		/// </summary>
		public object _Ven_DatVente
		{
			get
			{
				return _InternalVen_DatVente;	
			}
			// Declared as datetime, so the value must fall within the range of SQL datetime.
			set
			{	_InternalVen_DatVente= value;
					
				
			}
		}

		private object _InternalVen_DatVente;

		#endregion

	
		#region Property _Ven_StrProduit: {ReturnModel=NONE, Direction=INPUT, SqlType=NVarChar, ClrType=System.String, Treatment=None, TypeSqlServer=[nvarchar](100)}
		
		/// <summary>
		/// src = Ven_StrProduit
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>NONE</description></item>
		///	<item>	<term>Direction:</term><description>INPUT</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>NVarChar</description></item>
		///	<item>	<term>NetTypeReal:</term><description>System.String</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[nvarchar](100)</description></item>
		/// </list>
		/// </summary>
		public object _Ven_StrProduit
		{
			get
			{
				return _InternalVen_StrProduit;	
			}
			set
			{	_InternalVen_StrProduit= value;
					
				
			}
		}

		private object _InternalVen_StrProduit;

		#endregion

	
		#region Property _Ven_LngQuantite: {ReturnModel=NONE, Direction=INPUT, SqlType=Int, ClrType=System.Int64, Treatment=None, TypeSqlServer=[int]}
		
		/// <summary>
		/// src = Ven_LngQuantite
		/// <list type="bullet">
		///	<item>	<term>ReturnModel:</term><description>NONE</description></item>
		///	<item>	<term>Direction:</term><description>INPUT</description></item>
		///	<item>	<term>BaseTypeReal:</term><description>Int</description></item>
		///	<item>	<term>NetTypeReal:</term><description>System.Int64</description></item>
		///	<item>	<term>Treatment:</term><description>None</description></item>
		///	<item>	<term>TypeSqlServer:</term><description>[int]</description></item>
		/// </list>
		/// </summary>
		public object _Ven_LngQuantite
		{
			get
			{
				return _InternalVen_LngQuantite;	
			}
			// The CLR type is Int64 but the SQL type is int, so values outside the Int32 range
			// cannot be sent.
			set
			{	_InternalVen_LngQuantite= value;
					
				
			}
		}

		private object _InternalVen_LngQuantite;

		#endregion

	
		#endregion
	}
	
}
