/*
 * Holds the state behind the spD_tVente parameters: the exceptions Execute records on failure, the
 * connection string, and the raw values that Reset and Dispose set back to null.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;

namespace Commandes.DataClasses.Parameters
{
  public partial class spD_tVente
  {
    #region Members
    internal SqlException sqlException;
    internal Exception otherException;

	  private string connectionString;
	
	  private Object _InternalRETURN_VALUE;
	  /// <summary>
	  /// A null value here is sent to the procedure as DBNull.
	  /// </summary>
	  private Object _InternalVen_GuidID;
    #endregion Members

    #region Constructors
    public spD_tVente()
    {}
    #endregion Constructors

    #region Getter methods
    public string StoredProcedureName
    {
      get { return "spD_tVente"; }
    }
    #endregion Getter methods
  }
}
