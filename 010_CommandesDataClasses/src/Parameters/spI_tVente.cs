/*
 * Holds the state behind the spI_tVente parameters: the exceptions Execute records, the connection
 * string, and the procedure's values, which Reset and Dispose set to null.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;

namespace Commandes.DataClasses.Parameters
{
  public partial class spI_tVente
  {
    #region Members
    internal SqlException sqlException;
    internal Exception otherException;

	  private string connectionString;
	
	  private Object _InternalRETURN_VALUE;
	  /// <summary>
	  /// After a successful run, Execute replaces this with the procedure's output value, or with
	  /// null if DBNull comes back.
	  /// </summary>
	  private Object _InternalVen_GuidID;
	  private Object _InternalVen_StrNomClient;
	  private Object _InternalVen_DatVente;
	  private Object _InternalVen_StrProduit;
	  private Object _InternalVen_LngQuantite;
	  private Object _InternalVen_LngStatus;
    #endregion Members

    #region Constructors
    public spI_tVente()
    {}
    #endregion Constructors

    #region Getter methods
    public string StoredProcedureName
    {
      get { return "spI_tVente"; }
    }
    #endregion Getter methods
  }
}
