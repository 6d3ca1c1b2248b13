/*
 * Exercises the data-class wrappers end to end. Each test fills a Parameters object, hands it by
 * ref to the matching StoredProcedures Execute overload, and checks the returned bool and the
 * values written back into the parameters. On failure it checks ErrorSource with SqlException or
 * OtherException. Insert and Read are shared helpers that create a sale and fetch it back by id,
 * each on its own connection. Tests run one at a time because they share one database and one
 * registry value, and the oldest-order test calls spD_xDeleteDatabase, after which earlier sales
 * no longer read back.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using Commandes.DataClasses;
using Microsoft.Win32;
using Xunit;
using P = Commandes.DataClasses.Parameters;
using S = Commandes.DataClasses.StoredProcedures;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

// Runs against the Commandes database through the SQL Server stand-in (stubs/start.sh).
public class DataClassesTests
{
	/// <summary>
	/// A SQL login; AWrongPasswordFailsTheLogin changes only the password to make this login fail.
	/// </summary>
	static readonly string Connection = Information.BuildConnectionString("localhost", "Commandes", "account", "password");

	/// <summary>
	/// Leaves _Ven_GuidID unset so the procedure makes the id and writes it back. Status 0 is a
	/// pending order that spS_xObtenirProchaineCommande can pick, and 1 is one it skips, as the
	/// 2001 sale in the oldest-order test shows.
	/// </summary>
	static Guid Insert(string Client, DateTime Date, int Status = 0)
	{
		P.spI_tVente Parameters = new P.spI_tVente();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_StrNomClient = Client;
		Parameters._Ven_DatVente = Date;
		Parameters._Ven_StrProduit = "Stylo";
		Parameters._Ven_LngQuantite = 3;
		Parameters._Ven_LngStatus = Status;
		Assert.True(new S.spI_tVente().Execute(ref Parameters));
		return (Guid)Parameters._Ven_GuidID;
	}

	/// <summary>
	/// spS_tVente takes the id as its 16 bytes, not as a Guid. The DataSet overload fills Rows,
	/// passed in as null, and names its table after the procedure, and Read returns null when no
	/// sale has that id.
	/// </summary>
	static DataRow Read(Guid Id)
	{
		P.spS_tVente Parameters = new P.spS_tVente();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_GuidID = Id.ToByteArray();
		DataSet Rows = null;
		Assert.True(new S.spS_tVente().Execute(ref Parameters, ref Rows));
		return Rows.Tables["spS_tVente"].Rows.Count == 0 ? null : Rows.Tables["spS_tVente"].Rows[0];
	}

	[Fact]
	public void InsertGivesANewIdThatReadsBack()
	{
		// Whole seconds, so the datetime column's rounding leaves the value equal on the way back.
		DateTime Date = new DateTime(2002, 3, 14, 10, 20, 30);
		Guid Id = Insert("Dupont", Date);
		P.spS_tVente Parameters = new P.spS_tVente();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_GuidID = Id.ToByteArray();
		SqlDataReader Reader;
		Assert.True(new S.spS_tVente().Execute(ref Parameters, out Reader));
		using (Reader)
		{
			Assert.True(Reader.Read());
			Assert.Equal(Id, Reader.GetGuid(S.spS_tVente.Fields.Ven_GuidID.ColumnIndex));
			Assert.Equal("Dupont", Reader.GetString(S.spS_tVente.Fields.Ven_StrNomClient.ColumnIndex));
			Assert.Equal(Date, Reader.GetDateTime(S.spS_tVente.Fields.Ven_DatVente.ColumnIndex));
			Assert.Equal(3, Reader.GetInt32(S.spS_tVente.Fields.Ven_LngQuantite.ColumnIndex));
			// One id gives one row.
			Assert.False(Reader.Read());
		}
	}

	[Fact]
	public void UpdateKeepsOrClearsNullValuesAsConsiderNullSays()
	{
		Guid Id = Insert("Dupont", new DateTime(2002, 3, 14));
		// With ConsiderNull false, null parameters leave their columns alone, so only the product
		// changes and the client stays Dupont. With it true, nulls are written, so the client,
		// never set on these Parameters, and the product both become DBNull.
		P.spU_tVente Parameters = new P.spU_tVente();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_GuidID = Id;
		Parameters._Ven_StrProduit = "Cahier";
		Parameters._ConsiderNull = false;
		Assert.True(new S.spU_tVente().Execute(ref Parameters));
		Assert.Equal("Dupont", Read(Id)["Ven_StrNomClient"]);
		Assert.Equal("Cahier", Read(Id)["Ven_StrProduit"]);

		Parameters._Ven_StrProduit = null;
		Parameters._ConsiderNull = true;
		Assert.True(new S.spU_tVente().Execute(ref Parameters));
		Assert.Equal(DBNull.Value, Read(Id)["Ven_StrNomClient"]);
		Assert.Equal(DBNull.Value, Read(Id)["Ven_StrProduit"]);
	}

	[Fact]
	public void DeleteRemovesTheSale()
	{
		Guid Id = Insert("Dupont", new DateTime(2002, 3, 14));
		P.spD_tVente Parameters = new P.spD_tVente();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_GuidID = Id;
		Assert.True(new S.spD_tVente().Execute(ref Parameters));
		Assert.Null(Read(Id));
	}

	[Fact]
	public void AnInsertOnTheCallersTransactionStaysOnlyWhenCommitted()
	{
		// Setting SqlConnection and SqlTransaction instead of a connection string makes Execute
		// run on the caller's connection inside its transaction and leaves the commit to the
		// caller. Read uses its own connection, so it finds the sale only after Commit: false on
		// the rolled-back pass and true on the committed one.
		using (SqlConnection Caller = new SqlConnection(Connection))
		{
			Caller.Open();
			foreach (bool Commit in new[] { false, true })
			{
				SqlTransaction Transaction = Caller.BeginTransaction();
				P.spI_tVente Parameters = new P.spI_tVente();
				Parameters.SqlConnection = Caller;
				Parameters.SqlTransaction = Transaction;
				Parameters._Ven_StrNomClient = "Dupont";
				Assert.True(new S.spI_tVente().Execute(ref Parameters));
				if (Commit) Transaction.Commit(); else Transaction.Rollback();
				Assert.Equal(Commit, Read((Guid)Parameters._Ven_GuidID) != null);
			}
		}
	}

	[Fact]
	public void SalesComeBackAsXmlTextAndAsXmlReader()
	{
		// The ampersand checks that the text comes back escaped, since LoadXml would throw on a
		// bare one.
		Guid Id = Insert("Dupont & fils", new DateTime(2002, 3, 14));
		P.spS_tVente Parameters = new P.spS_tVente();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_GuidID = Id.ToByteArray();
		string Xml = null;
		Assert.True(new S.spS_tVente().Execute(ref Parameters, ref Xml));
		XmlDocument Document = new XmlDocument();
		Document.LoadXml(Xml);
		Assert.Equal(Id.ToString(), Document.DocumentElement.GetAttribute("Ven_GuidID"));
		Assert.Equal("Dupont & fils", Document.DocumentElement.GetAttribute("Ven_StrNomClient"));

		XmlReader Reader;
		Assert.True(new S.spS_tVente().Execute(ref Parameters, out Reader));
		using (Reader)
		{
			Reader.MoveToContent();
			Assert.Equal(Id.ToString(), Reader.GetAttribute("Ven_GuidID"));
		}
	}

	[Fact]
	public void DisplayListsIdAndClient()
	{
		Guid Id = Insert("Durand", new DateTime(2002, 3, 14));
		P.spS_tVente_Display Parameters = new P.spS_tVente_Display();
		Parameters.ConnectionString = Connection;
		Parameters._Ven_GuidID = Id.ToByteArray();
		DataSet Rows = null;
		Assert.True(new S.spS_tVente_Display().Execute(ref Parameters, ref Rows));
		DataRow Row = Rows.Tables[0].Rows[0];
		// The Display procedure names its columns ID1 and Display, read here by name in the
		// DataSet and by index in the reader.
		Assert.Equal(Id, Row[S.spS_tVente_Display.Fields.ID1.ColumnName]);
		Assert.Equal("Durand", Row[S.spS_tVente_Display.Fields.Display.ColumnName]);

		SqlDataReader Reader;
		Assert.True(new S.spS_tVente_Display().Execute(ref Parameters, out Reader));
		using (Reader)
		{
			Assert.True(Reader.Read());
			Assert.Equal("Durand", Reader.GetString(S.spS_tVente_Display.Fields.Display.ColumnIndex));
		}
	}

	[Fact]
	public void AReaderOverloadGivesItsOwnConnectionBackWhenTheReaderClosesOrTheCallFails()
	{
		// One connection in the pool: a call that kept the last one waits in vain.
		string Alone = Connection + ";Max Pool Size=1;Connect Timeout=3";
		Guid Id = Insert("Dupont", new DateTime(2002, 3, 14));
		// Two rounds are run: the failing calls of the first must also give the connection back,
		// or the second round's first call times out.
		for (int Call = 0; Call < 2; Call++)
		{
			P.spS_tVente Parameters = new P.spS_tVente();
			Parameters.ConnectionString = Alone;
			Parameters._Ven_GuidID = Id.ToByteArray();
			P.spS_tVente_Display Display = new P.spS_tVente_Display();
			Display.ConnectionString = Alone;
			Display._Ven_GuidID = Id.ToByteArray();
			SqlDataReader Reader;
			XmlReader Xml;
			Assert.True(new S.spS_tVente().Execute(ref Parameters, out Reader));
			Reader.Close();
			Assert.True(new S.spS_tVente_Display().Execute(ref Display, out Reader));
			Reader.Close();
			Assert.True(new S.spS_tVente().Execute(ref Parameters, out Xml));
			Xml.Close();

			// A Guid where the procedures take its bytes: the execution fails.
			Parameters._Ven_GuidID = Id;
			Display._Ven_GuidID = Id;
			Assert.False(new S.spS_tVente().Execute(ref Parameters, out Reader));
			Assert.False(new S.spS_tVente_Display().Execute(ref Display, out Reader));
			Assert.False(new S.spS_tVente().Execute(ref Parameters, out Xml));
			// Only the source of the last failed call, the XmlReader overload, is checked.
			Assert.Equal(ErrorSourceEnum.Err6_Other, Parameters.ErrorSource);
		}
	}

	static P.spS_xObtenirProchaineCommande NextOrder()
	{
		P.spS_xObtenirProchaineCommande Parameters = new P.spS_xObtenirProchaineCommande();
		Parameters.ConnectionString = Connection;
		Assert.True(new S.spS_xObtenirProchaineCommande().Execute(ref Parameters));
		return Parameters;
	}

	static void DeleteDatabase()
	{
		P.spD_xDeleteDatabase Parameters = new P.spD_xDeleteDatabase();
		Parameters.ConnectionString = Connection;
		Assert.True(new S.spD_xDeleteDatabase().Execute(ref Parameters));
	}

	[Fact]
	public void TheOldestPendingOrderComesFirstUntilItsStatusChanges()
	{
		DeleteDatabase();
		// This sale has the oldest date but status 1, so it is skipped. Premier, inserted after
		// Second but dated earlier, is picked, so the order goes by sale date, not by insertion.
		Insert("Exporte", new DateTime(2001, 1, 1), 1);
		Guid Second = Insert("Second", new DateTime(2002, 2, 2));
		Guid First = Insert("Premier", new DateTime(2002, 1, 1));

		P.spS_xObtenirProchaineCommande Next = NextOrder();
		Assert.Equal(First, Next._Ven_GuidID);
		Assert.Equal("Premier", Next._Ven_StrNomClient);
		Assert.Equal(new DateTime(2002, 1, 1), Next._Ven_DatVente);
		Assert.Equal(3, Next._Ven_LngQuantite);

		P.spU_xChangerStatut Statut = new P.spU_xChangerStatut();
		Statut.ConnectionString = Connection;
		Statut._Ven_GuidID = First;
		// Sets the status to 1, which takes Premier out of the pending orders and leaves Second
		// next.
		Assert.True(new S.spU_xChangerStatut().Execute(ref Statut));
		Assert.Equal(1, Read(First)["Ven_LngStatus"]);
		Assert.Equal(Second, NextOrder()._Ven_GuidID);

		DeleteDatabase();
		// With no pending order, the output id stays null.
		Assert.Null(NextOrder()._Ven_GuidID);
		Assert.Null(Read(Second));
	}

	[Fact]
	public void RebuildIndexesRuns()
	{
		P.spX_xRebuildIndexes Parameters = new P.spX_xRebuildIndexes();
		Parameters.ConnectionString = Connection;
		Assert.True(new S.spX_xRebuildIndexes().Execute(ref Parameters));
		Assert.Equal(ErrorSourceEnum.Err0_NoError, Parameters.ErrorSource);
		// The procedure's return value comes back in _RETURN_VALUE.
		Assert.Equal(0, Parameters._RETURN_VALUE);
	}

	[Fact]
	public void WithoutAConnectionStringTheRegistryIsUsedAndAnEmptyOneIsRefused()
	{
		P.spX_xRebuildIndexes Parameters = new P.spX_xRebuildIndexes();
		// With no connection string and no registry value, the empty string read from the registry
		// is refused with an ArgumentException at connection initialization.
		Assert.False(new S.spX_xRebuildIndexes().Execute(ref Parameters));
		Assert.Equal(ErrorSourceEnum.Err1_ConnectionInitialization, Parameters.ErrorSource);
		Assert.IsType<ArgumentException>(Parameters.OtherException);

		Registry.SetValue(Information.RegistryKey, "ConnectionString", Connection);
		try
		{
			Parameters = new P.spX_xRebuildIndexes();
			Assert.True(new S.spX_xRebuildIndexes().Execute(ref Parameters));
		}
		finally
		{
			// The value is removed again so that later tests and runs find no registry value, as
			// before.
			Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Commandes\DataClasses", true).DeleteValue("ConnectionString");
		}
	}

	[Fact]
	public void AServerThatDoesNotAnswerIsReportedAsOpeningError()
	{
		P.spD_xDeleteDatabase Parameters = new P.spD_xDeleteDatabase();
		// Nothing answers on port 1, and the short timeout keeps the failed open quick.
		Parameters.ConnectionString = "Data Source=localhost,1; Initial Catalog=Commandes; User ID=account; Password=password; Connect Timeout=2";
		Assert.False(new S.spD_xDeleteDatabase().Execute(ref Parameters));
		Assert.Equal(ErrorSourceEnum.Err3_ConnectionOpening, Parameters.ErrorSource);
		Assert.NotNull(Parameters.SqlException);
	}

	[Fact]
	public void AFailingProcedureIsReportedAsExecutionError()
	{
		Guid Id = Insert("Dupont", new DateTime(2002, 3, 14));
		P.spI_tVente Parameters = new P.spI_tVente();
		Parameters.ConnectionString = Connection;
		// An id that already names a sale makes the insert fail only once the connection is open.
		Parameters._Ven_GuidID = Id;
		Assert.False(new S.spI_tVente().Execute(ref Parameters));
		Assert.Equal(ErrorSourceEnum.Err4_QueryExecution, Parameters.ErrorSource);
		Assert.NotNull(Parameters.SqlException);
	}

	[Fact]
	public void AWrongPasswordFailsTheLogin()
	{
		P.spD_xDeleteDatabase Parameters = new P.spD_xDeleteDatabase();
		// A refused login counts as an opening error, just like an unreachable server.
		Parameters.ConnectionString = Information.BuildConnectionString("localhost", "Commandes", "account", "wrong");
		Assert.False(new S.spD_xDeleteDatabase().Execute(ref Parameters));
		Assert.Equal(ErrorSourceEnum.Err3_ConnectionOpening, Parameters.ErrorSource);
		Assert.NotNull(Parameters.SqlException);
	}
}
