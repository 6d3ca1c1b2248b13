/*
 * Holds the state behind the spD_xDeleteDatabase parameters: the exceptions Execute records on
 * failure, the connection string, and the return value, which Reset and Dispose set to null.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;

namespace Commandes.DataClasses.Parameters
{
  public partial class spD_xDeleteDatabase
  {
    #region Members
    internal SqlException sqlException;
    internal Exception otherException;

	private string connectionString;
	
	/// <summary>
	/// Stays null when the procedure's return value comes back as DBNull.
	/// </summary>
	private Object _InternalRETURN_VALUE;
    #endregion Members

    #region Constructors
    public spD_xDeleteDatabase()
    {}
    #endregion Constructors

    #region Getter methods
    public string StoredProcedureName
    {
      get { return "spD_xDeleteDatabase"; }
    }
    #endregion Getter methods
  }
}
