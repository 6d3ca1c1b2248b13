/*
 * Checks OperationJS.Travail against a local Commandes database using Windows authentication, and
 * that an empty connection string surfaces as ArgumentException.
 */
using System;
using ClasseJSharp;
using Xunit;

public class OperationJSTests
{
	[Fact]
	public void TravailMovesTheDateByTheNumberPlusThreeTwice()
	{
		string Connection = "Data Source=" + Environment.MachineName + "; Initial Catalog=Commandes; Integrated Security=SSPI";
		// (2 + 3) twice is 10 days, so 14 March becomes 24 March.
		Assert.Equal(new DateTime(2002, 3, 24), new OperationJS().Travail(2, new DateTime(2002, 3, 14), Connection));
	}

	[Fact]
	public void TravailThrowsWhatTheProcedureCallReports()
	{
		Assert.Throws<ArgumentException>(() => new OperationJS().Travail(2, new DateTime(2002, 3, 14), ""));
	}
}
