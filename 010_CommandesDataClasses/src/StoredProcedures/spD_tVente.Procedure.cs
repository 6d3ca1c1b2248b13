using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
  /// <summary>
  /// Summary description for spD_tVente.
  /// </summary>
  public class spD_tVente : IDisposable
  {
    #region Dispose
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
      if (Disposing)
      {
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
    #endregion Dispose

    #region Private methods
    /// <summary>
    /// Builds a command ready to run. On failure both outs are null, the exception is stored on
    /// Parameters, and the method returns false.
    /// </summary>
    private bool InitializeConnection(ref Commandes.DataClasses.Parameters.spD_tVente Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand )
    {
      try
      {
        if (Parameters.SqlConnection == null)
        {
          string connectionString;
          // Order of precedence: the string on Parameters if not null or empty, then this class's
          // own field if not empty, then the registry.
          if (string.IsNullOrEmpty(Parameters.ConnectionString))
          {
            if (ConnectionString == "")
              // Get the value from the registry
              connectionString = Commandes.DataClasses.Information.GetConnectionStringFromRegistry();
            else
              // Set the value from the ConnectionString property
              connectionString = ConnectionString;
          }
          else
            // Set the value from the ConnectionString parameter
            connectionString = Parameters.ConnectionString;
          // An empty result becomes an ArgumentException, which the general catch below records in
          // OtherException.
          if (connectionString == "")
            throw new ArgumentException("The connection string cannot be empty.","ConnectionString");
          // Create and open the connection object
          Parameters.errorSource = ErrorSourceEnum.Err3_ConnectionOpening;
          // Only a connection opened here is handed back through the out parameter, so Execute
          // knows which connection it may close. A failed Open reports Err3_ConnectionOpening.
          SqlConnection = new SqlConnection(connectionString);
          SqlConnection.Open();
          // and the command object
          SqlCommand = SqlConnection.CreateCommand();
        }
        else
        {
          // A caller-supplied connection comes back as null so Execute never closes it.
          // errorSource stays at Err1_ConnectionInitialization on this path.
          SqlConnection = null;
          SqlCommand = Parameters.SqlConnection.CreateCommand();
        }
        // Set the transaction
        SqlCommand.Transaction = Parameters.SqlTransaction;
        // Initialize the Timeout property
        SqlCommand.CommandTimeout = Parameters.CommandTimeOut;
        // Set the command type to stored procedure
        SqlCommand.CommandType = CommandType.StoredProcedure;
        // and the command text to the stored procedure name
        SqlCommand.CommandText = "spD_tVente";
        return true;
      }
      catch (SqlException sqlex)
      {
      	SqlConnection = null;
        SqlCommand = null;
        // Set the error values
        Parameters.sqlException = sqlex;
        return false;
      }
      catch (Exception ex)
      {
      	SqlConnection = null;
        SqlCommand = null;
        // Set the error values
        Parameters.otherException = ex;
        return false;
      }
    }

    /// <summary>
    /// Parameter names must match those declared by the procedure. Failures are stored on
    /// Parameters rather than thrown.
    /// </summary>
    private bool DeclareParameters(ref Commandes.DataClasses.Parameters.spD_tVente Parameters, ref SqlCommand SqlCommand)
    {
      try
      {
        SqlParameter WorkParameter;
        
        // Receives the integer given by the procedure's RETURN statement. The initial DBNull is
        // replaced once the command has run.
        WorkParameter = new SqlParameter("@RETURN_VALUE", SqlDbType.Int, 4);
        WorkParameter.Direction = ParameterDirection.ReturnValue;
        WorkParameter.IsNullable = true;
        WorkParameter.Value = System.DBNull.Value;
        SqlCommand.Parameters.Add(WorkParameter);
        WorkParameter = new SqlParameter("@Ven_GuidID", SqlDbType.UniqueIdentifier, 16);
        WorkParameter.SourceColumn = "Ven_GuidID";
        WorkParameter.Direction = ParameterDirection.Input;
        // A null identifier is sent as DBNull, so the procedure receives NULL instead of failing
        // on a missing argument.
        if (Parameters._Ven_GuidID != null)
        {
          WorkParameter.Value = Parameters._Ven_GuidID;
        }
        else
        {
          WorkParameter.IsNullable = true;
          WorkParameter.Value = System.DBNull.Value;
        }
        SqlCommand.Parameters.Add(WorkParameter);

				return true;
      }
      catch(SqlException sqlex)
      {
        // Set the error values
        Parameters.sqlException = sqlex;
        return false;
      }
      catch(Exception ex)
      {
        Parameters.otherException = ex;
        return false;
      }
    }

    /// <summary>
    /// Copies results back onto Parameters. DBNull becomes null, so callers only need to test for
    /// null.
    /// </summary>
    private bool RetrieveParameters(ref Commandes.DataClasses.Parameters.spD_tVente Parameters, ref SqlCommand SqlCommand )
    {
      try
      {
        // Reading a name that was never declared throws, and the exception is recorded in
        // OtherException.
        if (SqlCommand.Parameters["@RETURN_VALUE"].Value != System.DBNull.Value)
          Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value);
        else
          Parameters.setRETURN_VALUE(null);

        return true;
      }
      catch(SqlException sqlex)
      {
        // Set the error values
        Parameters.sqlException = sqlex;
        return false;
      }
      catch(Exception ex)
      {
        Parameters.otherException = ex;
        return false;
      }
    }

    #endregion Private methods

    #region Public methods
    /// <summary>
    /// Runs the procedure once. On true, errorSource is Err0_NoError. On false, errorSource names
    /// the failing step and SqlException or OtherException holds the cause. Neither exception field
    /// is cleared beforehand, so call Reset between runs.
    /// </summary>
    public bool Execute(ref Commandes.DataClasses.Parameters.spD_tVente Parameters)
    {
      SqlConnection SqlConnection = null;
      SqlCommand SqlCommand = null;
      bool Success = false;

      try
      {
        // Initialize the connection object
        Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
        // Each step sets errorSource before it starts. A helper that fails returns false, and the
        // finally block still runs.
        Success = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
        if (!Success) return false;

        // Set the parameters
        Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
        Success = DeclareParameters(ref Parameters, ref SqlCommand);
        if (!Success) return false;

        // Execute the SQL statement
        Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
        // Return values are only available after the call completes, which is why retrieval comes
        // last.
        SqlCommand.ExecuteNonQuery();

        // Get output parameters values
        Parameters.errorSource = ErrorSourceEnum.Err5_ParametersRetrieval;
        Success = RetrieveParameters(ref Parameters, ref SqlCommand );
      }
      catch (SqlException sqlex)
      {
        // Set the error values
        Parameters.sqlException = sqlex;
        Success = false;
      }
      catch (Exception ex)
      {
        // Non-SQL errors from ExecuteNonQuery, such as InvalidOperationException, report
        // Err6_Other. SQL errors keep the step value.
        Parameters.otherException = ex;
        Success = false;
        Parameters.errorSource = ErrorSourceEnum.Err6_Other;
      }
      finally
      {
        if (SqlCommand != null) SqlCommand.Dispose();
        // Only a connection opened by this call is closed; a caller's transaction is never on it.
        if (SqlConnection != null)
          if (SqlConnection.State == ConnectionState.Open)
            SqlConnection.Close();
        // Reset only on success, so a failure leaves the step it reached visible through
        // ErrorSource.
        if (Success)
          // Initialize the errorSource at the end in case of success
          Parameters.errorSource = ErrorSourceEnum.Err0_NoError;
      }
      return Success;
		}
    #endregion Public methods
    #region Members
    private string ConnectionString = "";
    #endregion Members
  }
}
