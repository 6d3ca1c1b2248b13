using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
  /// <summary>
  /// Summary description for spD_xDeleteDatabase.
  /// </summary>
  public class spD_xDeleteDatabase : IDisposable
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
    /// Returns a command ready to run, or false with both outs null and the exception stored on
    /// Parameters.
    /// </summary>
    private bool InitializeConnection(ref Commandes.DataClasses.Parameters.spD_xDeleteDatabase Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand )
    {
      try
      {
        if (Parameters.SqlConnection == null)
        {
          string connectionString;
          // Precedence: the connection string on Parameters, then this class's own field if not
          // empty, then the registry.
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
          // An empty string throws ArgumentException, which is recorded as OtherException by the
          // general catch.
          if (connectionString == "")
            throw new ArgumentException("The connection string cannot be empty.","ConnectionString");
          // Create and open the connection object
          Parameters.errorSource = ErrorSourceEnum.Err3_ConnectionOpening;
          // A failed Open reports Err3_ConnectionOpening. Only a connection created here is
          // returned, so Execute knows it may close it.
          SqlConnection = new SqlConnection(connectionString);
          SqlConnection.Open();
          // and the command object
          SqlCommand = SqlConnection.CreateCommand();
        }
        else
        {
          // A supplied connection is returned as null so Execute never closes it, and errorSource
          // stays Err1_ConnectionInitialization.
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
        SqlCommand.CommandText = "spD_xDeleteDatabase";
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
    /// Only the return status is declared, because the procedure takes no arguments.
    /// </summary>
    private bool DeclareParameters(ref Commandes.DataClasses.Parameters.spD_xDeleteDatabase Parameters, ref SqlCommand SqlCommand)
    {
      try
      {
        SqlParameter WorkParameter;
        
        // Holds the integer from the procedure's RETURN statement. DBNull is replaced after
        // execution.
        WorkParameter = new SqlParameter("@RETURN_VALUE", SqlDbType.Int, 4);
        WorkParameter.Direction = ParameterDirection.ReturnValue;
        WorkParameter.IsNullable = true;
        WorkParameter.Value = System.DBNull.Value;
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
    /// DBNull becomes null on Parameters. An undeclared name would throw and be recorded as
    /// OtherException.
    /// </summary>
    private bool RetrieveParameters(ref Commandes.DataClasses.Parameters.spD_xDeleteDatabase Parameters, ref SqlCommand SqlCommand )
    {
      try
      {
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
    /// Runs the procedure once. A false result leaves errorSource at the failing step, with
    /// SqlException or OtherException holding the cause. Old exception values persist until Reset.
    /// </summary>
    public bool Execute(ref Commandes.DataClasses.Parameters.spD_xDeleteDatabase Parameters)
    {
      SqlConnection SqlConnection = null;
      SqlCommand SqlCommand = null;
      bool Success = false;

      try
      {
        // Initialize the connection object
        Parameters.errorSource = ErrorSourceEnum.Err1_ConnectionInitialization;
        // Each step sets errorSource first. A helper failure returns false, and the finally block
        // still disposes the command.
        Success = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
        if (!Success) return false;

        // Set the parameters
        Parameters.errorSource = ErrorSourceEnum.Err2_ParametersSetting;
        Success = DeclareParameters(ref Parameters, ref SqlCommand);
        if (!Success) return false;

        // Execute the SQL statement
        Parameters.errorSource = ErrorSourceEnum.Err4_QueryExecution;
        // The return status is readable only after this call, so retrieval follows it.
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
        // Non-SQL errors from ExecuteNonQuery report Err6_Other, while SQL errors keep the step
        // value.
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
        // Cleared only on success, so a failure still shows the step reached.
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
