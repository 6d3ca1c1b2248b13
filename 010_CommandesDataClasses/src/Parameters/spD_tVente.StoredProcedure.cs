using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{
	[Serializable()]
	public partial class spD_tVente : MarshalByRefObject, IDisposable, IErrorInformation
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
        // Only references are cleared here. The SqlConnection reference is neither cleared nor
        // closed, so whoever supplied it still has to close it.
        if (Disposing)
        {
          // Free as much memory as possible
          _InternalRETURN_VALUE = null;
          _InternalVen_GuidID = null;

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
    /// Same literal as StoredProcedureName and the command text. Renaming the procedure means
    /// changing all three.
    /// </summary>
    public string StoredProcedure
    {
      get { return "spD_tVente"; }
    }

    /// <summary>
    /// Names the step that was running when the last Execute failed. It is Err0_NoError after a
    /// successful run or after Reset.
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
      // Clears the identifier, the return value and the error state. Connection, transaction,
      // connection string and timeout are kept, so the object can be reused for the next sale.
      _InternalRETURN_VALUE = null;
      _InternalVen_GuidID = null;
      errorSource = ErrorSourceEnum.Err0_NoError;
      sqlException = null;
      otherException = null;
    }
    #endregion Public methods

    #region Accessors
    public SqlTransaction SqlTransaction
    {
      get {return sqlTransaction;}
      set {sqlTransaction = value;}
    }

    /// <summary>
    /// When set, Execute runs on this connection as it is and never opens or closes it, so it must
    /// already be open.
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
    /// Zero is replaced as well, so an unlimited wait cannot be asked for. For example, 0 or -5
    /// become 30 seconds and 60 stays 60.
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
    /// Read-only to callers. Execute fills it from the procedure's RETURN status, and it is null
    /// when nothing came back.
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
    /// Identifies the sale to delete. It is sent as a uniqueidentifier, and null is passed as
    /// DBNull.
    /// </summary>
    public Object _Ven_GuidID
    {
      get { return _InternalVen_GuidID;}
      set { _InternalVen_GuidID = value;}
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
