using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{
	[Serializable()]
	public partial class spI_tVente : MarshalByRefObject, IDisposable, IErrorInformation
	{
	
	#region Disposer
		#region Public Methods
		/// <summary>
		/// Implementation to the IDisposable interface.
		/// It disposes the used resources.
		/// </summary>
    public void Dispose()
		{
      Dispose(true);
      // Since Dispose has done its job, we tell the garbage collector
      // to suppress the finalization of this object
      // thus saving finalization costs.
      GC.SuppressFinalize(this);
		}
		#endregion Public methods
		#region Protected Methods
    /// <summary>
    /// This is the main disposal routine which really takes care of disposing the unmanaged ressources.
    /// To be implemented by any object consuming or wrapping unmanaged resources,
    /// such as file or window handles, network connections or  allocated memory
    /// taken from unmanaged code.
    /// Should be called when the object itself is being disposed using the Dispose method, that is
    /// why the Disposing parameter is set to true, or when the garbage collector somehow 
    /// calls the Finalize method.
    /// In that case Disposing is set to false as the members of the object should not be touched.
    /// </summary>
    /// <param name="Disposing">Set to true if Dispose has been called on this object by the user, otherwise set to false
    /// if the object is being finalized by the garbage collector.</param>
    protected void Dispose(bool Disposing)
		{
        // Only references are cleared. The SqlConnection is neither cleared nor closed, so the
        // caller that supplied it must close it.
        if (Disposing)
        {
          // Free as much memory as possible
          _InternalRETURN_VALUE = null;
          _InternalVen_GuidID = null;
          _InternalVen_StrNomClient = null;
          _InternalVen_DatVente = null;
          _InternalVen_StrProduit = null;
          _InternalVen_LngQuantite = null;
          _InternalVen_LngStatus = null;

            // Free up the exceptions
            sqlException = null;
            otherException = null;
            // Avoid disposing the ConnectString as it can be used outside the stored procedure object
            connectionString = null;
            // Avoid disposing the SqlTransaction as it can be used outside the stored procedure object
            sqlTransaction = null;
        }
    }
		/// <summary>
		/// Calls the main disposal routine with the Disposing parameter set to false.
		/// </summary>
    protected void Finalize()
    {
      // We call the Dispose command with the "Disposing" flag set to false,
      // since there is no need to touch any other objects that may already be finalized
      Dispose(false);
    }

		#endregion Protected Methods

	#endregion Disposer

    #region Getter methods
    /// <summary>
    /// Repeats the StoredProcedureName literal and the CommandText. Renaming the procedure means
    /// changing all three.
    /// </summary>
    public string StoredProcedure
    {
      get { return "spI_tVente"; }
    }

    /// <summary>
    /// The step that was running when the last Execute failed. It is Err0_NoError after success or
    /// Reset.
    /// </summary>
    public ErrorSourceEnum ErrorSource
    {
      get { return errorSource; }
    }
    #endregion Getter methods

    #region Public methods
    /// <summary>
    /// Resets the parameters.
    /// </summary>
    public void Reset()
    {
      // Clears every input, including the identifier, along with the results and error state.
      // Connection, transaction, connection string and timeout are kept, so all sale fields must
      // be set again before the next Execute.
      _InternalRETURN_VALUE = null;
      _InternalVen_GuidID = null;
      _InternalVen_StrNomClient = null;
      _InternalVen_DatVente = null;
      _InternalVen_StrProduit = null;
      _InternalVen_LngQuantite = null;
      _InternalVen_LngStatus = null;
      errorSource = ErrorSourceEnum.Err0_NoError;
      sqlException = null;
      otherException = null;
    }
    #endregion Public methods

    #region Accessors
    /// <summary>
    /// Set on the command. It is required when the connection has a pending local transaction, and
    /// while set Execute leaves its own connection open.
    /// </summary>
    public SqlTransaction SqlTransaction
    {
      get {return sqlTransaction;}
      set {sqlTransaction = value;}
    }

    /// <summary>
    /// If set, Execute uses it as it is and never opens or closes it, so it must already be open.
    /// </summary>
    public SqlConnection SqlConnection
	  {
      get {return sqlConnection;}
		  set {sqlConnection = value;}
	  }

    public SqlException SqlException
    {
      get {return sqlException;}
    }

    public Exception OtherException
    {
      get {return otherException;}
    }

    public string ConnectionString
    {
      get {return connectionString;}
      set {connectionString = value;}
    }

    /// <summary>
    /// Zero is replaced too, so 0 or -1 become 30 seconds and 120 stays 120.
    /// </summary>
    public int CommandTimeOut
    {
      get {return commandTimeOut;}
      set 
      {
        commandTimeOut = value;
        // Set it to the default value if negative
        if (commandTimeOut <= 0) commandTimeOut = 30;
      }
    }

    /// <summary>
    /// Read-only to callers. Execute fills it from the RETURN status, or sets null when none came
    /// back.
    /// </summary>
    public Object _RETURN_VALUE 
    {
      get { return _InternalRETURN_VALUE;}
    }
    internal void setRETURN_VALUE(Object value)
    {
      _InternalRETURN_VALUE = value;
    }
    /// <summary>
    /// Both input and output. Leave it null or set an identifier. After a successful Execute it
    /// holds the value the procedure returned, or null if the procedure returned NULL.
    /// </summary>
    public Object _Ven_GuidID
    {
      get { return _InternalVen_GuidID;}
      set { _InternalVen_GuidID = value;}
    }
    /// <summary>
    /// Sent as varchar(255). Null is passed as DBNull.
    /// </summary>
    public Object _Ven_StrNomClient
    {
      get { return _InternalVen_StrNomClient;}
      set { _InternalVen_StrNomClient = value;}
    }
    /// <summary>
    /// Sent as SQL datetime, which starts in 1753, so DateTime.MinValue is rejected when the
    /// command runs.
    /// </summary>
    public Object _Ven_DatVente
    {
      get { return _InternalVen_DatVente;}
      set { _InternalVen_DatVente = value;}
    }
    public Object _Ven_StrProduit
    {
      get { return _InternalVen_StrProduit;}
      set { _InternalVen_StrProduit = value;}
    }
    /// <summary>
    /// Sent as a 32-bit int. Null is passed as DBNull.
    /// </summary>
    public Object _Ven_LngQuantite
    {
      get { return _InternalVen_LngQuantite;}
      set { _InternalVen_LngQuantite = value;}
    }
    public Object _Ven_LngStatus
    {
      get { return _InternalVen_LngStatus;}
      set { _InternalVen_LngStatus = value;}
    }
    #endregion Accessors

    #region Members
    internal ErrorSourceEnum errorSource = ErrorSourceEnum.Err0_NoError;
    private SqlTransaction sqlTransaction = null;
    private SqlConnection sqlConnection = null;
    private int commandTimeOut = 30;
    #endregion Members
  }
}
