/*
 * Drives Default.aspx over HTTP as a form post would. Each response's hidden view state fields are
 * read back and posted with the two text boxes and the Go button, so every post builds on the page
 * the previous one returned.
 */
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Xunit;

// Runs against the page served by 008_WebVB/start.sh, as a browser does.
public class WebVBTests
{
	/// <summary>
	/// The port comes from WEBVB_PORT and falls back to 8080.
	/// </summary>
	static readonly string Address = "http://127.0.0.1:" + (Environment.GetEnvironmentVariable("WEBVB_PORT") ?? "8080") + "/Default.aspx";

	static string Field(string Page, string Name)
	{
		// The value attribute may sit before or after name, and only one group matches, so joining
		// both groups gives the value.
		Match Found = Regex.Match(Page, "name=\"" + Name + "\"[^>]*?value=\"([^\"]*)\"|value=\"([^\"]*)\"[^>]*?name=\"" + Name + "\"");
		return Found.Success ? WebUtility.HtmlDecode(Found.Groups[1].Value + Found.Groups[2].Value) : null;
	}

	static string LabDate(string Page)
	{
		return Regex.Match(Page, "<span id=\"labDate\">([^<]*)</span>").Groups[1].Value;
	}

	static string Go(WebClient Browser, string Page, string NombreA, string Date)
	{
		NameValueCollection Form = new NameValueCollection();
		Form["__VIEWSTATE"] = Field(Page, "__VIEWSTATE");
		Form["__EVENTVALIDATION"] = Field(Page, "__EVENTVALIDATION");
		Form["txtNombreA"] = NombreA;
		Form["txtDate"] = Date;
		Form["cmdGo"] = "Go!";
		return Encoding.UTF8.GetString(Browser.UploadValues(Address, Form));
	}

	[Fact]
	public void GoShowsTheNewDateAndABadNumberShowsTheError()
	{
		using (WebClient Browser = new WebClient())
		{
			string Page = Browser.DownloadString(Address);
			// Null here means the first page has no value attribute on either box.
			Assert.Null(Field(Page, "txtNombreA"));
			Assert.Null(Field(Page, "txtDate"));

			Page = Go(Browser, Page, "2", "2002-03-14");
			string Shown = LabDate(Page);
			Assert.Equal(new DateTime(2002, 3, 24), DateTime.Parse(Shown, CultureInfo.InvariantCulture));

			// An empty number should make the label show an error text instead of a date.
			Page = Go(Browser, Page, "", "2002-04-01");
			Assert.NotEqual(Shown, LabDate(Page));
			Assert.NotEqual("", LabDate(Page));
		}
	}
}
