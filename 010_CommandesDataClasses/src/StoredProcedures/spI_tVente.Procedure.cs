using System;
using System.Data;
using System.Data.SqlClient;

namespace Commandes.DataClasses.StoredProcedures
{
  /// <summary>
  /// Summary description for spI_tVente.
  /// </summary>
  public class spI_tVente : IDisposable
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
    private bool InitializeConnection(ref Commandes.DataClasses.Parameters.spI_tVente Parameters, out SqlConnection SqlConnection, out SqlCommand SqlCommand )
    {
      try
      {
        if (Parameters.SqlConnection == null)
        {
          string connectionString;
          // Precedence: the connection string on Parameters if not null or empty, then this
          // class's own field if not empty, then the registry.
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
          // An empty string becomes an ArgumentException, which the general catch stores in
          // OtherException.
          if (connectionString == "")
            throw new ArgumentException("The connection string cannot be empty.","ConnectionString");
          // Create and open the connection object
          Parameters.errorSource = ErrorSourceEnum.Err3_ConnectionOpening;
          // A failed Open reports Err3_ConnectionOpening. Only a connection opened here is handed
          // back, so Execute knows which connection it may close.
          SqlConnection = new SqlConnection(connectionString);
          SqlConnection.Open();
          // and the command object
          SqlCommand = SqlConnection.CreateCommand();
        }
        else
        {
          // A caller-supplied connection comes back as null so Execute leaves it open, and
          // errorSource stays Err1_ConnectionInitialization.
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
        SqlCommand.CommandText = "spI_tVente";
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
    /// Names must match those declared by the procedure. Every null property is sent as DBNull, so
    /// the procedure receives NULL.
    /// </summary>
    private bool DeclareParameters(ref Commandes.DataClasses.Parameters.spI_tVente Parameters, ref SqlCommand SqlCommand)
    {
      try
      {
        SqlParameter WorkParameter;
        
        // Receives the integer from the procedure's RETURN statement. The initial DBNull is
        // replaced after execution.
        WorkParameter = new SqlParameter("@RETURN_VALUE", SqlDbType.Int, 4);
        WorkParameter.Direction = ParameterDirection.ReturnValue;
        WorkParameter.IsNullable = true;
        WorkParameter.Value = System.DBNull.Value;
        SqlCommand.Parameters.Add(WorkParameter);
        WorkParameter = new SqlParameter("@Ven_GuidID", SqlDbType.UniqueIdentifier, 16);
        WorkParameter.SourceColumn = "Ven_GuidID";
        // InputOutput, so the procedure can both read and assign the identifier.
        // RetrieveParameters copies the new value back onto Parameters.
        WorkParameter.Direction = ParameterDirection.InputOutput;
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
        // Strings longer than 255 characters are cut to this size when sent.
        WorkParameter = new SqlParameter("@Ven_StrNomClient", SqlDbType.VarChar, 255);
        WorkParameter.SourceColumn = "Ven_StrNomClient";
        WorkParameter.Direction = ParameterDirection.Input;
        if (Parameters._Ven_StrNomClient != null)
        {
          WorkParameter.Value = Parameters._Ven_StrNomClient;
        }
        else
        {
          WorkParameter.IsNullable = true;
          WorkParameter.Value = System.DBNull.Value;
        }
        SqlCommand.Parameters.Add(WorkParameter);
        // Maps to SQL datetime. Values before 1753 fail when the command runs.
        WorkParameter = new SqlParameter("@Ven_DatVente", SqlDbType.DateTime, 16);
        WorkParameter.SourceColumn = "Ven_DatVente";
        WorkParameter.Direction = ParameterDirection.Input;
        if (Parameters._Ven_DatVente != null)
        {
          WorkParameter.Value = Parameters._Ven_DatVente;
        }
        else
        {
          WorkParameter.IsNullable = true;
          WorkParameter.Value = System.DBNull.Value;
        }
        SqlCommand.Parameters.Add(WorkParameter);
        WorkParameter = new SqlParameter("@Ven_StrProduit", SqlDbType.VarChar, 255);
        WorkParameter.SourceColumn = "Ven_StrProduit";
        WorkParameter.Direction = ParameterDirection.Input;
        if (Parameters._Ven_StrProduit != null)
        {
          WorkParameter.Value = Parameters._Ven_StrProduit;
        }
        else
        {
          WorkParameter.IsNullable = true;
          WorkParameter.Value = System.DBNull.Value;
        }
        SqlCommand.Parameters.Add(WorkParameter);
        // A 32-bit int, so a value outside its range fails when the command runs.
        WorkParameter = new SqlParameter("@Ven_LngQuantite", SqlDbType.Int, 4);
        WorkParameter.SourceColumn = "Ven_LngQuantite";
        WorkParameter.Direction = ParameterDirection.Input;
        if (Parameters._Ven_LngQuantite != null)
        {
          WorkParameter.Value = Parameters._Ven_LngQuantite;
        }
        else
        {
          WorkParameter.IsNullable = true;
          WorkParameter.Value = System.DBNull.Value;
        }
        SqlCommand.Parameters.Add(WorkParameter);
        WorkParameter = new SqlParameter("@Ven_LngStatus", SqlDbType.Int, 4);
        WorkParameter.SourceColumn = "Ven_LngStatus";
        WorkParameter.Direction = ParameterDirection.Input;
        if (Parameters._Ven_LngStatus != null)
        {
          WorkParameter.Value = Parameters._Ven_LngStatus;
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
    /// Copies the return status and the identifier back. DBNull becomes null so callers only test
    /// for null.
    /// </summary>
    private bool RetrieveParameters(ref Commandes.DataClasses.Parameters.spI_tVente Parameters, ref SqlCommand SqlCommand )
    {
      try
      {
        if (SqlCommand.Parameters["@RETURN_VALUE"].Value != System.DBNull.Value)
          Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value);
        else
          Parameters.setRETURN_VALUE(null);

        // This overwrites whatever identifier the caller passed in with the value the procedure
        // left in the parameter.
        if (SqlCommand.Parameters["@Ven_GuidID"].Value != System.DBNull.Value)
          Parameters._Ven_GuidID = SqlCommand.Parameters["@Ven_GuidID"].Value;
        else
          Parameters._Ven_GuidID = null;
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
    /// Records one sale. On true, _Ven_GuidID holds the identifier and errorSource is Err0_NoError.
    /// On false, errorSource names the failing step and SqlException or OtherException holds the
    /// cause. Exception fields are not cleared here, so call Reset between runs.
    /// </summary>
    public bool Execute(ref Commandes.DataClasses.Parameters.spI_tVente Parameters)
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
        // Output and return values are filled in only after this call completes, so retrieval must
        // follow it.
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
        // Non-SQL errors from ExecuteNonQuery, such as a value that cannot be converted, report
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
        // Reset only on success, so a failure anywhere above leaves the step it reached visible
        // through ErrorSource.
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
