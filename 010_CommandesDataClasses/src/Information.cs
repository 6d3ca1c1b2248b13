using System.Data.SqlClient;
using Microsoft.Win32;

namespace Commandes.DataClasses
{
	/// <summary>
	/// Connection strings for the data classes.
	/// </summary>
	public class Information
	{
		/// <summary>
		/// The registry key whose ConnectionString value the wrappers fall back on.
		/// </summary>
		public const string RegistryKey = @"HKEY_LOCAL_MACHINE\SOFTWARE\Commandes\DataClasses";

		/// <summary>
		/// A SQL Server connection string with a SQL login.
		/// </summary>
		public static string BuildConnectionString(string Server, string Database, string Account, string Password)
		{
			SqlConnectionStringBuilder Builder = new SqlConnectionStringBuilder();
			Builder.DataSource = Server;
			Builder.InitialCatalog = Database;
			Builder.UserID = Account;
			Builder.Password = Password;
			return Builder.ConnectionString;
		}

		/// <summary>
		/// The ConnectionString value under RegistryKey, or "" when there is none.
		/// </summary>
		public static string GetConnectionStringFromRegistry()
		{
			object Value = Registry.GetValue(RegistryKey, "ConnectionString", "");
			return Value == null ? "" : Value.ToString();
		}
	}
}
