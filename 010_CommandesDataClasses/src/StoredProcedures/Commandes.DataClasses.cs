/*
 * Runs two SQL Server stored procedures through ADO.NET. Each procedure has an executor class in
 * the StoredProcedures namespace and a matching parameter object, which carries the inputs, the
 * outputs and the error state. Execute passes that object by reference through
 * InitializeConnection, DeclareParameters, ExecuteNonQuery and RetrieveParameters. Before each
 * step it writes the stage into errorSource, so a failure is caught, stored on the object with the
 * stage it hit, and reported as false instead of being thrown. The connection is either opened for
 * the one call and closed afterwards, or taken from the caller and left open.
 */
namespace Commandes.DataClasses.StoredProcedures
{
/// <summary>
/// The executor keeps no state between calls except the private ConnectionString field, so one
/// instance can run Execute any number of times with different parameter objects.
/// </summary>
public class spX_xCalculComplique : System.IDisposable
{	
	public void Dispose()
	{
		Dispose(true);
		System.GC.SuppressFinalize(this);
	}
	protected void Dispose (bool Disposing)
	{
		if (Disposing)
		{
		}
	}	
	protected void Finalize ()
	{
		Dispose(false);
	}
	/// <summary>
	/// Builds the command for one call and returns false instead of throwing. The caught exception
	/// goes to Parameters, and errorSource keeps the stage that Execute or this method last set.
	/// </summary>
	private bool InitializeConnection (ref Commandes.DataClasses.Parameters.spX_xCalculComplique Parameters, out System.Data.SqlClient.SqlConnection SqlConnection, out System.Data.SqlClient.SqlCommand SqlCommand)
	{
		try
		{
			if (Parameters.SqlConnection == null)
			{
				/* 如果不是挂起模式则创建新的连接实例。每个存储过程调用都创建自己的连接实例。*/			
				/* 确定给定提供的连接字符串(如果有的话)。*/			
				string LocalConnectionString;
				// The connection string is chosen in order of precedence.
				// Parameters.ConnectionString wins unless it is null or empty, then the instance
				// field unless it is "", then the registry. For example, with a null parameter
				// string and the field at "", the registry value is used.
				if (string.IsNullOrEmpty(Parameters.ConnectionString)) if (this.ConnectionString == "") LocalConnectionString = Commandes.DataClasses.Information.GetConnectionStringFromRegistry(); else LocalConnectionString = this.ConnectionString; else LocalConnectionString = Parameters.ConnectionString;
				// An empty result throws here, before errorSource moves to Err3, so the
				// ArgumentException lands in otherException with errorSource still
				// Err1_ConnectionInitialization.
				if (LocalConnectionString == "") throw new System.ArgumentException ("The connection string cannot be empty.","ConnectionString");
				/* 创建连接对象。 */
				Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err3_ConnectionOpening;
				SqlConnection = new System.Data.SqlClient.SqlConnection (LocalConnectionString);
				SqlConnection.Open();
				SqlCommand = SqlConnection.CreateCommand();
			}
			else
			{
				/* 如果是挂起模式则简单的获取 SqlCommand 对象。*/
				SqlConnection = null;
				// The out connection stays null on this path, so the finally block in Execute
				// neither closes nor disposes the caller's connection. Only the command is
				// disposed there.
				SqlCommand = Parameters.SqlConnection.CreateCommand();
			}
			/* 执行配置。 */
			SqlCommand.Transaction = Parameters.SqlTransaction;
			// The transaction may be null, which runs the command outside any transaction. When it
			// is set, it must belong to the connection used above.
			SqlCommand.CommandTimeout = Parameters.CommandTimeOut;
			SqlCommand.CommandType = System.Data.CommandType.StoredProcedure;			
			// With CommandType set to StoredProcedure, CommandText is read as a procedure name,
			// and the ReturnValue parameter receives its integer return code.
			SqlCommand.CommandText="spX_xCalculComplique";
			/* 操作成功 */
			return true;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			// Out parameters must be assigned on every path, so they are nulled here, and Execute
			// then has nothing to dispose or close.
			SqlConnection = null;
			SqlCommand = null;
			Parameters.sqlException = sqlException;
			return false;
		}
		catch (System.Exception otherException)
		{
			SqlConnection = null;
			SqlCommand = null;
			Parameters.otherException = otherException;
			return false;
		}
	}
	/// <summary>
	/// Adds the parameters in the order the procedure expects, with names that RetrieveParameters
	/// later looks up by string. A renamed entry here makes that lookup throw.
	/// </summary>
	private bool DeclareParameters (ref Commandes.DataClasses.Parameters.spX_xCalculComplique Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
	{
		try
		{
			System.Data.SqlClient.SqlParameter SqlParameter;
			
			// The return-value slot is added as DBNull and is filled in only by ExecuteNonQuery.
			SqlParameter = new System.Data.SqlClient.SqlParameter("@RETURN_VALUE", System.Data.SqlDbType.Int, 4);
			SqlParameter.Direction = System.Data.ParameterDirection.ReturnValue;
			SqlParameter.IsNullable = true;
			SqlParameter.Value = System.DBNull.Value;
			SqlCommand.Parameters.Add(SqlParameter);
			SqlParameter = new System.Data.SqlClient.SqlParameter("@NbA", System.Data.SqlDbType.Int, 4);
			SqlParameter.Direction = System.Data.ParameterDirection.InputOutput;
			// A null input is sent as DBNull, so the procedure sees SQL NULL. Anything else is
			// passed as given.
			if (Parameters._NbA != null) SqlParameter.Value = Parameters._NbA; else 
			{
				SqlParameter.IsNullable = true;
				SqlParameter.Value = System.DBNull.Value;
			}
			SqlCommand.Parameters.Add(SqlParameter);
			SqlParameter = new System.Data.SqlClient.SqlParameter("@Date", System.Data.SqlDbType.DateTime, 16);
			SqlParameter.Direction = System.Data.ParameterDirection.InputOutput;
			if (Parameters._Date != null) SqlParameter.Value = Parameters._Date; else 
			{
				SqlParameter.IsNullable = true;
				SqlParameter.Value = System.DBNull.Value;
			}
			SqlCommand.Parameters.Add(SqlParameter);
			return true;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			Parameters.sqlException = sqlException;
			return false;
		}
		catch (System.Exception otherException)
		{
			Parameters.otherException = otherException;
			return false;
		}
	}
	/// <summary>
	/// Runs only after ExecuteNonQuery succeeds. It copies output values back onto Parameters and
	/// turns DBNull into null, so callers test for null and never for DBNull.
	/// </summary>
	private bool RetrieveParameters (ref Commandes.DataClasses.Parameters.spX_xCalculComplique Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
	{
		try
		{
			if (SqlCommand.Parameters["@RETURN_VALUE"].Value != System.DBNull.Value) Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value); else Parameters.setRETURN_VALUE(null);
			// @NbA and @Date are InputOutput, so the values the caller passed in are overwritten
			// here by whatever the procedure left in them.
			if (SqlCommand.Parameters["@NbA"].Value != System.DBNull.Value) Parameters._NbA = SqlCommand.Parameters["@NbA"].Value; else Parameters._NbA = null;
			if (SqlCommand.Parameters["@Date"].Value != System.DBNull.Value) Parameters._Date = SqlCommand.Parameters["@Date"].Value; else Parameters._Date = null;
			return true;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			Parameters.sqlException = sqlException;
			return false;
		}
		catch (System.Exception otherException)
		{
			Parameters.otherException = otherException;
			return false;
		}
	}
	/// <summary>
	/// Neither sqlException nor otherException is cleared here. A value left by an earlier failed
	/// call stays on the parameter object unless it is reset, so callers should judge by the
	/// returned bool and by ErrorSource.
	/// </summary>
	public bool Execute (ref Commandes.DataClasses.Parameters.spX_xCalculComplique Parameters)
	{	
		System.Data.SqlClient.SqlConnection SqlConnection = null;
		System.Data.SqlClient.SqlCommand SqlCommand = null;
		bool returnValue = false;
		try
		{
			/* 存储过程调用中会出现各种错误。请不要忽略任何一个 SqlException 或 OtherException 因为没有保存任何消息。请参阅 Parameters.ErrorSource 获得错误源位置。 */
			/* 尝试连接至数据库。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err1_ConnectionInitialization;
			// The helper methods catch their own exceptions. The catch blocks below therefore
			// mostly see failures from ExecuteNonQuery, plus anything else thrown directly in this
			// try.
			returnValue = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
			if (!returnValue) return false;
			/* 尝试进行参数赋值。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err2_ParametersSetting;
			returnValue = DeclareParameters (ref Parameters, ref SqlCommand);
			if (!returnValue) return false;
			/* 执行存储过程。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err4_QueryExecution;
			// On a caller-supplied connection that is not open, this throws
			// InvalidOperationException, which ends as Err6_Other.
			SqlCommand.ExecuteNonQuery();
  			/* 尝试获取参数。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err5_ParametersRetrieval;
			returnValue = RetrieveParameters (ref Parameters, ref SqlCommand);
			/* 如果执行成功，存储过程调用同样将返回公认的参数赋值结果。 */
			return returnValue;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			// A SqlException leaves errorSource at the stage it was set to, typically
			// Err4_QueryExecution.
			Parameters.sqlException = sqlException;
			returnValue = false;
		}
		catch (System.Exception otherException)
		{
			Parameters.otherException = otherException;
			returnValue = false;
			// Non-SQL exceptions replace the stage with Err6_Other, so the step that failed is
			// lost for them.
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err6_Other;
		}
		finally
		{
			/* 清除命令对象。 */
			if (SqlCommand != null) SqlCommand.Dispose();
			/* 如果连接是这里打开的且处于打开状态则关闭连接。 */
			if (SqlConnection != null && SqlConnection.State == System.Data.ConnectionState.Open) SqlConnection.Close();
			/* 成功时清除错误源。 */
			if (returnValue) Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err0_NoError;
		}
		// Reached only after one of the catch blocks. Every path through the try returns from
		// inside it, and the finally block runs first in each case.
		return returnValue;
	}
	/// <summary>
	/// Stays "" unless changed, and then it only serves as the fallback between the parameter
	/// string and the registry.
	/// </summary>
	private string ConnectionString = "";
    public spX_xCalculComplique()
    {
    }
}

}
namespace Commandes.DataClasses.Parameters
{
/// <summary>
/// Parameter and result holder for spX_xRebuildIndexes. The procedure takes no inputs, so the
/// object carries only connection settings, the return code and error state.
/// </summary>
[System.SerializableAttribute()]
public class spX_xRebuildIndexes : System.MarshalByRefObject, System.IDisposable, Commandes.DataClasses.IErrorInformation
{
	internal System.Data.SqlClient.SqlException sqlException;
	internal System.Exception otherException;
	public string StoredProcedureName
	{
		get { return "spX_xRebuildIndexes";}
	}
	public void Dispose()
	{
		Dispose(true);
		System.GC.SuppressFinalize(this);
	}
	protected void Dispose(bool Disposing)
	{
		if (Disposing)
		{
			// Only references are dropped. The connection and transaction are not closed or
			// disposed here, and sqlConnection is left as it is.
			_InternalRETURN_VALUE = null;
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
	public string StoredProcedure
	{
		get { return "spX_xRebuildIndexes";}
	}
	/// <summary>
	/// Written by the executor at each stage and reset to Err0_NoError only on success or by Reset.
	/// </summary>
	internal Commandes.DataClasses.ErrorSourceEnum errorSource = Commandes.DataClasses.ErrorSourceEnum.Err0_NoError;
	public Commandes.DataClasses.ErrorSourceEnum ErrorSource
	{
		get { return errorSource;}
	}
	/// <summary>
	/// Clears only the results and error state. Connection string, transaction, connection and
	/// timeout are kept, so the same object can be executed again.
	/// </summary>
	public void Reset()
	{
		this._InternalRETURN_VALUE = null;
		errorSource = Commandes.DataClasses.ErrorSourceEnum.Err0_NoError;
		this.sqlException = null;
		this.otherException = null;
	}
	private string connectionString;
	private System.Data.SqlClient.SqlTransaction sqlTransaction = null;
	/// <summary>
	/// When set, the executor uses this connection instead of opening its own and never closes it.
	/// It must already be open before Execute is called.
	/// </summary>
	private System.Data.SqlClient.SqlConnection sqlConnection = null;
	private int commandTimeOut = 30;
	public System.Data.SqlClient.SqlTransaction SqlTransaction 
	{
		get { return sqlTransaction; }
		set { sqlTransaction = value; }
	}
	public System.Data.SqlClient.SqlConnection SqlConnection
	{
		get { return sqlConnection; }
		set { sqlConnection = value; }
	}
	public System.Data.SqlClient.SqlException SqlException
	{
		get { return sqlException; }
	}
	public System.Exception OtherException
	{
		get { return otherException; }
	}
	public string ConnectionString 
	{
		get { return connectionString; }
		set { connectionString = value; }
	}
	public int CommandTimeOut
	{
		get { return commandTimeOut; }
		set
		{
			commandTimeOut = value;
			// Any value of zero or below becomes 30. For example, setting 0 or -5 yields 30 and
			// 120 stays 120, so the no-limit meaning that ADO.NET gives to a CommandTimeout of 0
			// can't be reached.
			if (commandTimeOut <= 0) commandTimeOut = 30;
		}
	}
	private object _InternalRETURN_VALUE;
	public object _RETURN_VALUE
	{
		get { return this._InternalRETURN_VALUE; }
	}
	/// <summary>
	/// Internal, so only the executor sets the return code. It holds null when the procedure
	/// returned DBNull, before any run and after Reset.
	/// </summary>
	internal void setRETURN_VALUE(object value)
	{
		this._InternalRETURN_VALUE=value;
	}
	public spX_xRebuildIndexes()
	{
	}
}

}
namespace Commandes.DataClasses.StoredProcedures
{
/// <summary>
/// Same flow as the other executor, but the command carries only the return-value parameter.
/// </summary>
public class spX_xRebuildIndexes : System.IDisposable
{	
	public void Dispose()
	{
		Dispose(true);
		System.GC.SuppressFinalize(this);
	}
	protected void Dispose (bool Disposing)
	{
		if (Disposing)
		{
		}
	}	
	protected void Finalize ()
	{
		Dispose(false);
	}
	private bool InitializeConnection (ref Commandes.DataClasses.Parameters.spX_xRebuildIndexes Parameters, out System.Data.SqlClient.SqlConnection SqlConnection, out System.Data.SqlClient.SqlCommand SqlCommand)
	{
		try
		{
			if (Parameters.SqlConnection == null)
			{
				/* 如果不是挂起模式则创建新的连接实例。每个存储过程调用都创建自己的连接实例。*/			
				/* 确定给定提供的连接字符串(如果有的话)。*/			
				string LocalConnectionString;
				if (string.IsNullOrEmpty(Parameters.ConnectionString)) if (this.ConnectionString == "") LocalConnectionString = Commandes.DataClasses.Information.GetConnectionStringFromRegistry(); else LocalConnectionString = this.ConnectionString; else LocalConnectionString = Parameters.ConnectionString;
				if (LocalConnectionString == "") throw new System.ArgumentException ("The connection string cannot be empty.","ConnectionString");
				/* 创建连接对象。 */
				Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err3_ConnectionOpening;
				SqlConnection = new System.Data.SqlClient.SqlConnection (LocalConnectionString);
				SqlConnection.Open();
				SqlCommand = SqlConnection.CreateCommand();
			}
			else
			{
				/* 如果是挂起模式则简单的获取 SqlCommand 对象。*/
				SqlConnection = null;
				SqlCommand = Parameters.SqlConnection.CreateCommand();
			}
			/* 执行配置。 */
			SqlCommand.Transaction = Parameters.SqlTransaction;
			SqlCommand.CommandTimeout = Parameters.CommandTimeOut;
			SqlCommand.CommandType = System.Data.CommandType.StoredProcedure;			
			SqlCommand.CommandText="spX_xRebuildIndexes";
			/* 操作成功 */
			return true;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			SqlConnection = null;
			SqlCommand = null;
			Parameters.sqlException = sqlException;
			return false;
		}
		catch (System.Exception otherException)
		{
			SqlConnection = null;
			SqlCommand = null;
			Parameters.otherException = otherException;
			return false;
		}
	}
	private bool DeclareParameters (ref Commandes.DataClasses.Parameters.spX_xRebuildIndexes Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
	{
		try
		{
			System.Data.SqlClient.SqlParameter SqlParameter;
			
			SqlParameter = new System.Data.SqlClient.SqlParameter("@RETURN_VALUE", System.Data.SqlDbType.Int, 4);
			SqlParameter.Direction = System.Data.ParameterDirection.ReturnValue;
			SqlParameter.IsNullable = true;
			SqlParameter.Value = System.DBNull.Value;
			SqlCommand.Parameters.Add(SqlParameter);
			return true;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			Parameters.sqlException = sqlException;
			return false;
		}
		catch (System.Exception otherException)
		{
			Parameters.otherException = otherException;
			return false;
		}
	}
	private bool RetrieveParameters (ref Commandes.DataClasses.Parameters.spX_xRebuildIndexes Parameters, ref System.Data.SqlClient.SqlCommand SqlCommand)
	{
		try
		{
			// The return code is the only result here. A null means the procedure returned DBNull.
			if (SqlCommand.Parameters["@RETURN_VALUE"].Value != System.DBNull.Value) Parameters.setRETURN_VALUE(SqlCommand.Parameters["@RETURN_VALUE"].Value); else Parameters.setRETURN_VALUE(null);
			return true;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			Parameters.sqlException = sqlException;
			return false;
		}
		catch (System.Exception otherException)
		{
			Parameters.otherException = otherException;
			return false;
		}
	}
	/// <summary>
	/// As with the other Execute, errors from an earlier call are not cleared. Calling Reset first
	/// gives a clean error state.
	/// </summary>
	public bool Execute (ref Commandes.DataClasses.Parameters.spX_xRebuildIndexes Parameters)
	{	
		System.Data.SqlClient.SqlConnection SqlConnection = null;
		System.Data.SqlClient.SqlCommand SqlCommand = null;
		bool returnValue = false;
		try
		{
			/* 存储过程调用中会出现各种错误。请不要忽略任何一个 SqlException 或 OtherException 因为没有保存任何消息。请参阅 Parameters.ErrorSource 获得错误源位置。 */
			/* 尝试连接至数据库。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err1_ConnectionInitialization;
			returnValue = InitializeConnection(ref Parameters, out SqlConnection, out SqlCommand);
			if (!returnValue) return false;
			/* 尝试进行参数赋值。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err2_ParametersSetting;
			returnValue = DeclareParameters (ref Parameters, ref SqlCommand);
			if (!returnValue) return false;
			/* 执行存储过程。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err4_QueryExecution;
			SqlCommand.ExecuteNonQuery();
  			/* 尝试获取参数。 */
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err5_ParametersRetrieval;
			returnValue = RetrieveParameters (ref Parameters, ref SqlCommand);
			/* 如果执行成功，存储过程调用同样将返回公认的参数赋值结果。 */
			return returnValue;
		}
		catch (System.Data.SqlClient.SqlException sqlException)
		{
			Parameters.sqlException = sqlException;
			returnValue = false;
		}
		catch (System.Exception otherException)
		{
			Parameters.otherException = otherException;
			returnValue = false;
			Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err6_Other;
		}
		finally
		{
			/* 清除命令对象。 */
			if (SqlCommand != null) SqlCommand.Dispose();
			/* 如果连接是这里打开的且处于打开状态则关闭连接。 */
			if (SqlConnection != null && SqlConnection.State == System.Data.ConnectionState.Open) SqlConnection.Close();
			/* 成功时清除错误源。 */
			if (returnValue) Parameters.errorSource = Commandes.DataClasses.ErrorSourceEnum.Err0_NoError;
		}
		return returnValue;
	}
	private string ConnectionString = "";
    public spX_xRebuildIndexes()
    {
    }
}

}
namespace Commandes.DataClasses
{
/// <summary>
/// The numbers do not follow the order of the steps. Err3 is set inside connection initialization
/// after Err1, and Err6 is used only when a non-SQL exception reaches Execute.
/// </summary>
public enum ErrorSourceEnum 
{
	Err0_NoError,
	Err1_ConnectionInitialization,
	Err2_ParametersSetting,
	Err3_ConnectionOpening,
	Err4_QueryExecution,
	Err5_ParametersRetrieval,
	Err6_Other
}
}
namespace Commandes.DataClasses
{
/// <summary>
/// Read-only error view of a parameter object, so callers can check the outcome of any call without
/// knowing which procedure it wraps.
/// </summary>
public interface IErrorInformation
{
	System.Exception OtherException{get;}
	System.Data.SqlClient.SqlException SqlException{get;}
	ErrorSourceEnum ErrorSource{get;}
	string StoredProcedureName {get;}
}
}
