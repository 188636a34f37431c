/*
 * End-to-end tests that drive the running web application over HTTP, each with its own
 * cookie-keeping client from WebSite. They check pages, JSON answers of the metadata handler and
 * SOAP answers of the scheduled tasks service. A metadata request is a GET whose JSON is
 * URL-encoded into a query parameter named after the request type. The answer is parsed into
 * dictionaries, and lists inside it are read as ArrayList. Several tests first log on through
 * WebSite.LogOn. The expected report, folder and task names come from the engine data and the test
 * repository that WebSite sets up.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Script.Serialization;
using System.Xml.Linq;
using NUnit.Framework;

namespace Torvodex.onVision.WebServices.Tests
{
	[TestFixture]
	public class WebServicesTests
	{
		/// <summary>
		/// JSON members without braces, so tests can join them with further members. Target repeats
		/// the repository, project and report catalog that WebSite registers, and SignOn adds the
		/// manual user's credentials.
		/// </summary>
		private const string Target = "\"Repository\":\"Agora\",\"Project\":\"Budget\",\"ReportCatalog\":\"Reports\"";
		private const string SignOn = ",\"UserName\":\"alice\",\"Password\":\"secret\"";

		private static Dictionary<string, object> Query(HttpClient session, string request, string json)
		{
			// Example: for MetaDataRequest.ReportTree the URL becomes
			// QueryMetadataHandler.ashx?MetaDataRequest.ReportTree=%7b%22Repository…, because
			// UrlEncode turns braces and quotes into percent escapes.
			string url = "QueryMetadataHandler.ashx?" + request + "=" + HttpUtility.UrlEncode(json);
			using (HttpResponseMessage response = session.GetAsync(url).Result)
			{
				string body = response.Content.ReadAsStringAsync().Result;
				// A body that is not a JSON object, such as an HTML error page, fails here with
				// the whole body as the message instead of a parse error further on.
				Assert.That(body, Does.StartWith("{"), body);
				return new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(body);
			}
		}

		private static IEnumerable<Dictionary<string, object>> Items(Dictionary<string, object> answer, string name)
		{
			// A missing key fails with the whole answer re-serialized as the message; each element
			// of the named list is expected to be a JSON object.
			Assert.That(answer.ContainsKey(name), Is.True, new JavaScriptSerializer().Serialize(answer));
			return ((System.Collections.ArrayList)answer[name]).Cast<Dictionary<string, object>>();
		}

		[Test]
		public void LogOnThroughDefaultAndEmpty_ThenReportTree()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				string page = WebSite.LogOn(session);
				StringAssert.DoesNotContain("Exception", page, page);
				// With Recursive true the answer carries nested Children lists. The asserts below
				// walk them: two top nodes, three children under the first, and one under that
				// node's first child.
				var answer = Query(session, "MetaDataRequest.ReportTree", "{" + Target + ",\"Recursive\":true}");
				var top = Items(answer, "MetaDataResponse.ReportTree").ToList();
				// AreEqual rather than AreEquivalent, so the order Sales then Overview is checked
				// too.
				CollectionAssert.AreEqual(new[] { "Sales", "Overview" }, top.Select(n => (string)n["Name"]).ToArray());
				var sales = (System.Collections.ArrayList)top[0]["Children"];
				Assert.That(sales.Count, Is.EqualTo(3), "Sales: the folder Archive and two reports");
				var archive = (Dictionary<string, object>)sales[0];
				Assert.That(((System.Collections.ArrayList)archive["Children"]).Count, Is.EqualTo(1), "Archive: one report, loaded on demand");
			}
		}

		[Test]
		public void FilterReports_ByVariableValue_BelowTheFolder()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				// The credentials travel in the JSON itself, so no logon comes first. One
				// criterion filters the reports below the Sales folder by the value north of the
				// Region variable.
				string json = "{" + Target + SignOn + ",\"FolderUniqueName\":\"Sales\",\"Criteria\":[{\"VariableName\":\"Region\",\"VariableValue\":\"north\",\"Type\":1}]}";
				var reports = Items(Query(session, "MetaDataRequest.FilterReports", json), "MetaDataResponse.FilterReports").ToList();
				// AreEquivalent ignores order, but exactly these two names must come back.
				CollectionAssert.AreEquivalent(new[] { "Revenue", "Revenue 2025" }, reports.Select(r => (string)r["Name"]).ToArray());
				StringAssert.Contains("reportGUID=20000000-0000-0000-0000-000000000001", (string)reports.First(r => (string)r["Name"] == "Revenue")["Url"]);
			}
		}

		[Test]
		public void FilterReports_WithoutReportCatalog_IsRefused()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				// Only repository and folder are given, with no project or report catalog, so the
				// answer must hold an exception entry instead of a list.
				var answer = Query(session, "MetaDataRequest.FilterReports", "{\"Repository\":\"Agora\",\"FolderUniqueName\":\"Sales\"}");
				Assert.That(answer.ContainsKey("MetaDataResponse.Exception"), Is.True);
			}
		}

		[Test]
		public void WebJump_AfterCountAndButtonName_ListsEveryJump()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				// wjc gives the jump count and wj0 and wj1 the labels; each link must call
				// DoWebJumpClick with the button name and the label's index.
				string page = session.GetStringAsync("webJump.aspx?wjc=2&btnName=jump1&wj0=Sales&wj1=Costs").Result;
				StringAssert.Contains("DoWebJumpClick('jump1',0)\">Sales</a>", page, page);
				StringAssert.Contains("DoWebJumpClick('jump1',1)\">Costs</a>", page, page);
			}
		}

		[Test]
		public void PortalTokenAndFailUrl_StayWithTheirSessionAndSite()
		{
			using (HttpClient portalUser = WebSite.NewSession())
			using (HttpClient otherUser = WebSite.NewSession())
			{
				// Both clients open default.aspx without the login so that each has a session for
				// instance 1. The first user stores its token and fail URL last. If these values
				// were shared rather than kept per session, the other user would be redirected to
				// portal.htm with T1. The other user's own fail URL points to another host and
				// must not be followed either.
				portalUser.GetAsync("default.aspx?ShowLogin=0&InstanceId=1").Result.Dispose();
				otherUser.GetAsync("default.aspx?ShowLogin=0&InstanceId=1").Result.Dispose();
				otherUser.GetAsync("empty.aspx?InstanceId=1&token=T2&failURL=" + HttpUtility.UrlEncode("http://portal.example/portal.htm")).Result.Dispose();
				portalUser.GetAsync("empty.aspx?InstanceId=1&token=T1&failURL=portal.htm").Result.Dispose();
				using (HttpResponseMessage answer = otherUser.GetAsync("empty.aspx?InstanceId=1&showPortalErrorMessage=1").Result)
					Assert.That(answer.Headers.Location, Is.Null, "the other user is sent to the first user's portal, or to another site, with a token");
				// The error redirect must end in the first user's relative fail URL, with the
				// message and that user's own token appended; EndsWith accepts an absolute prefix
				// added by the server.
				using (HttpResponseMessage answer = portalUser.GetAsync("empty.aspx?InstanceId=1&showPortalErrorMessage=1").Result)
					StringAssert.EndsWith("portal.htm?msg=Error Incorrect Username or Password&token=T1", answer.Headers.Location == null ? "" : answer.Headers.Location.OriginalString);
			}
		}

		[Test]
		public void PickList_ShowsTheAttributeValueAsText()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				WebSite.LogOn(session);
				string url = "PickListManager.aspx?ButtonName=Region&ListDefinition=Region&Title=Region&InstanceId=1";
				string page = session.GetStringAsync(url).Result;
				StringAssert.Contains(">Europe</span>", page, page);
				// This entry checks that &, < and > in a value are HTML-encoded.
				StringAssert.Contains(">R&amp;D &lt;Europe&gt;</span>", page, page);

				// Expanding or collapsing a name that is no longer in the list leaves the list as it is.
				foreach (string command in new[] { "Collapse;[Region].[Asia]", "Expand;[Region].[Asia]" })
				{
					// Replays every hidden input of the last page by name and decoded value, and
					// T_Dummy then carries the command. Two hidden inputs with the same name would
					// make ToDictionary throw.
					var fields = Regex.Matches(page, "<input[^>]*type=\"hidden\"[^>]*>").Cast<Match>().ToDictionary(
						m => Regex.Match(m.Value, " name=\"([^\"]*)\"").Groups[1].Value, m => HttpUtility.HtmlDecode(Regex.Match(m.Value, " value=\"([^\"]*)\"").Groups[1].Value));
					fields["T_Dummy"] = command;
					using (HttpResponseMessage answer = session.PostAsync(url, new FormUrlEncodedContent(fields)).Result)
						page = answer.Content.ReadAsStringAsync().Result;
				}
				StringAssert.Contains(">Europe</span>", page, page);
			}
		}

		[Test]
		public void SelectReportBook_WithoutCurrentReport_SaysSo()
		{
			// Writes into the served copy a page that hosts only the user control, so its hidden
			// field can be read on its own. The file stays there until teardown deletes the whole
			// folder.
			File.WriteAllText(Path.Combine(WebSite.Root, "book.aspx"), "<%@ Page Language=\"C#\" %><%@ Register TagPrefix=\"t\" TagName=\"Book\" Src=\"~/Controls/SelectReportBookControl.ascx\" %>"
				+ "<form runat=\"server\"><t:Book ID=\"book\" runat=\"server\" /></form>");
			using (HttpClient session = WebSite.NewSession())
			{
				WebSite.LogOn(session);
				string page = session.GetStringAsync("book.aspx").Result;
				// After logon, with no report opened, the control's hidden field must hold 0; the
				// id prefix book_ comes from the control ID set in the page.
				StringAssert.IsMatch("id=\"book_hiddenHasCurrentReport\"[^>]* value=\"0\"", page, page);
			}
		}

		[Test]
		public void ExportReport_SendsFilesOfTheTempFolderOnly()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				// Asks for a file of the site root by its absolute path; the answer must not
				// contain that stylesheet's content.
				using (HttpResponseMessage outside = session.GetAsync("Forms/ExportReport.aspx?fileName=" + HttpUtility.UrlEncode(Path.Combine(WebSite.Root, "tree1.xsl")) + "&documentName=tree1&fileExtension=xsl").Result)
					StringAssert.DoesNotContain("xsl:stylesheet", outside.Content.ReadAsStringAsync().Result, "a file outside the export folder is sent");
				Directory.CreateDirectory(Path.Combine(WebSite.Root, "temp"));
				File.WriteAllText(Path.Combine(WebSite.Root, "temp", "s1_1_Revenue_xml.xpt"), "<p>Revenue</p>");
				// A file placed in the temp folder and named by a path relative to Forms must be
				// sent with its content.
				Assert.That(session.GetStringAsync("Forms/ExportReport.aspx?fileName=../temp/s1_1_Revenue_xml.xpt&documentName=Revenue&fileExtension=htm").Result, Does.Contain("<p>Revenue</p>"));
			}
		}

		/// <summary>
		/// Builds a SOAP envelope by hand: the operation element in the service namespace wraps the
		/// raw body XML. SOAPAction is the namespace, then /ScheduledTasksService/, then the
		/// operation, all in quotes. Example: DeleteScheduledTask posts a DeleteScheduledTask
		/// element holding the taskId element inside s:Body.
		/// </summary>
		private static XElement Soap(HttpClient session, string operation, string body)
		{
			const string ns = "http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks";
			string envelope = "<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body><" + operation + " xmlns=\"" + ns + "\">"
				+ body + "</" + operation + "></s:Body></s:Envelope>";
			var content = new StringContent(envelope, Encoding.UTF8, "text/xml");
			content.Headers.Add("SOAPAction", "\"" + ns + "/ScheduledTasksService/" + operation + "\"");
			using (HttpResponseMessage response = session.PostAsync("ScheduledTasksService.svc", content).Result)
			{
				string text = response.Content.ReadAsStringAsync().Result;
				// When the answer is no envelope, the failure message shows only the first h1, h2
				// or pre block of the error page, with a pre block cut to 1500 characters.
				Assert.That(text, Does.Contain("Envelope"), System.Text.RegularExpressions.Regex.Match(text, "<h1>.*?</h1>|<h2[^>]*>[^<]*</h2>|<pre[^>]*>[\\s\\S]{0,1500}").Value);
				return XElement.Parse(text);
			}
		}

		private static string[] TaskNames(XElement answer)
		{
			// Matches on local names so that the service's namespaces need not be known; the names
			// come back in document order.
			return answer.Descendants().Where(e => e.Name.LocalName == "LocalizedName").Select(e => e.Value).ToArray();
		}

		[Test]
		public void ScheduledTasks_AfterLogOn_ListAndDelete()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				WebSite.LogOn(session);
				// AreEqual also checks order; after the delete, the list is fetched again and only
				// the first task may remain.
				CollectionAssert.AreEqual(new[] { "Monthly revenue", "Weekly margin" }, TaskNames(Soap(session, "GetScheduledTasks", string.Empty)));

				XElement deleted = Soap(session, "DeleteScheduledTask", "<taskId>30000000-0000-0000-0000-000000000002</taskId>");
				// The Boolean result must come back as the text true.
				Assert.That(deleted.Descendants().Single(e => e.Name.LocalName == "DeleteScheduledTaskResult").Value, Is.EqualTo("true"), deleted.ToString());
				CollectionAssert.AreEqual(new[] { "Monthly revenue" }, TaskNames(Soap(session, "GetScheduledTasks", string.Empty)));
			}
		}

		[Test]
		public void ScheduledTasks_WithoutLogOn_FaultUserIsNotLoggedIn()
		{
			using (HttpClient session = WebSite.NewSession())
			{
				// Without a logon the service must answer with a fault carrying
				// UserIsNotLoggedInFault; Soap still parses it, because a fault is an envelope
				// too.
				XElement answer = Soap(session, "GetScheduledTasks", string.Empty);
				Assert.That(answer.Descendants().Any(e => e.Name.LocalName == "UserIsNotLoggedInFault"), Is.True, answer.ToString());
			}
		}
	}
}
