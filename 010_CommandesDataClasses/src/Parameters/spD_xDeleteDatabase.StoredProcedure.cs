using System;
using System.Data.SqlClient;

namespace Commandes.DataClasses.Parameters
{
	[Serializable()]
	public partial class spD_xDeleteDatabase : MarshalByRefObject, IDisposable, IErrorInformation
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
        // Only references are cleared. The SqlConnection is neither cleared nor closed here, so
        // the caller that supplied it must close it.
        if (Disposing)
        {
          // Free as much memory as possible
          _InternalRETURN_VALUE = null;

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
    /// Repeats the StoredProcedureName literal and the CommandText. All three must change together.
    /// </summary>
    public string StoredProcedure
    {
      get { return "spD_xDeleteDatabase"; }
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
      // This procedure takes no inputs, so only the return value and error state are cleared.
      // Connection settings and timeout survive for reuse.
      _InternalRETURN_VALUE = null;
      errorSource = ErrorSourceEnum.Err0_NoError;
      sqlException = null;
      otherException = null;
    }
    #endregion Public methods

    #region Accessors
    /// <summary>
    /// Set on the command. It is required if the connection has a pending local transaction, and
    /// while it is set Execute does not close its own connection.
    /// </summary>
    public SqlTransaction SqlTransaction
    {
      get {return sqlTransaction;}
      set {sqlTransaction = value;}
    }

    /// <summary>
    /// If set, Execute uses it without opening or closing it, so it must be open beforehand.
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
    /// Values of zero or below fall back to 30 seconds. For example, 0 becomes 30 and 45 stays 45.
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
    /// Filled only by Execute through setRETURN_VALUE. It is null when the procedure returned
    /// nothing.
    /// </summary>
    public Object _RETURN_VALUE 
    {
      get { return _InternalRETURN_VALUE;}
    }
    internal void setRETURN_VALUE(Object value)
    {
      _InternalRETURN_VALUE = value;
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
