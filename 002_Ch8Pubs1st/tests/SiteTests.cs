/*
 * Requests a page that does not exist on a locally served site and checks that the 404 reply
 * carries the stock ASP.NET not-found text.
 */
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using Xunit;

namespace Ch8Pubs_1st.Tests
{
	/// <summary>
	/// Job 3 through the site that ./start 002 serves.
	/// </summary>
	public class SiteTests
	{
		[Fact]
		public async Task MissingPageIsAnsweredByAspNetItself()
		{
			using (HttpClient client = new HttpClient())
			{
				// The site must already be listening on this address and port; if nothing answers,
				// GetAsync throws instead of an assertion failing.
				HttpResponseMessage response = await client.GetAsync("http://127.0.0.1:8082/NoSuchPage.aspx");
				string html = await response.Content.ReadAsStringAsync();

				// The body is passed as the message, so a wrong status shows what the server
				// actually sent.
				Assert.True(response.StatusCode == HttpStatusCode.NotFound, html);
				Assert.Contains("The resource cannot be found.", html);
			}
		}
	}
}
