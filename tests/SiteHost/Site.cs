using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;

namespace SiteHost
{
	/// <summary>
	/// Starts the web application the README's way (site.sh) on a free loopback port, from a fresh
	/// copy of the site folder and so of the database, and stops it on Dispose.
	/// </summary>
	public class Site : IDisposable
	{
		public static readonly string Root = FindRoot();
		public readonly string Folder;
		public readonly int Port;
		readonly string work;

		public Site() : this(null) { }

		/// <param name="change">Changes the copy's files (settings, style, language) before it starts.</param>
		protected Site(Action<string> change)
		{
			work = Path.Combine(Path.GetTempPath(), "zdx-" + Guid.NewGuid().ToString("N"));
			Folder = Path.Combine(work, "site");
			Directory.CreateDirectory(work);
			Run("cp", "-rL", Path.Combine(Root, "002_Zendanex/src"), Folder);
			File.Delete(Path.Combine(Folder, "db/global.asa"));
			Port = FreePort();
			if (change != null) change(Folder);
			Run("bash", Path.Combine(Root, "site.sh"), "start");
			using (var b = new Browser(this))
			{
				for (int i = 0; ; i++)
				{
					try { if (b.Get("default.aspx").Contains("</html>")) break; }
					catch (HttpRequestException) { if (i > 120) throw; }
					Thread.Sleep(1000);
				}
			}
		}

		/// <summary>
		/// Lays ZendaNex.config and a fresh db/global.asa (from db/global.sql) into the test's own base
		/// directory, where the site's and the library's data classes look for them.
		/// </summary>
		public static void PrepareBaseDirectory()
		{
			// Joined the way the code joins them: the base directory and the file name, as strings.
			string dir = AppDomain.CurrentDomain.BaseDirectory, src = Path.Combine(Root, "002_Zendanex/src");
			File.Copy(Path.Combine(src, "ZendaNex.config"), dir + "ZendaNex.config", true);
			Directory.CreateDirectory(dir + "db");
			File.Delete(dir + "db/global.asa");
			var psi = new ProcessStartInfo("sh", "-c 'sqlite3 \"" + dir + "db/global.asa\" < \"" + src + "/db/global.sql\"'")
			{ UseShellExecute = false };
			using (var p = Process.Start(psi)) p.WaitForExit();
		}

		/// <summary>Runs SQL on this copy's database with sqlite3 and returns what it prints.</summary>
		public string Sql(string text)
		{
			var psi = new ProcessStartInfo("sqlite3", "\"" + Path.Combine(Folder, "db/global.asa") + "\"")
			{ UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true };
			using (var p = Process.Start(psi))
			{
				p.StandardInput.WriteLine(".timeout 5000");
				p.StandardInput.WriteLine(text.TrimEnd().EndsWith(";") ? text : text + ";");
				p.StandardInput.Close();
				string output = p.StandardOutput.ReadToEnd();
				p.WaitForExit();
				return output.Trim();
			}
		}

		public string Url(string path) { return "http://127.0.0.1:" + Port + "/" + path; }

		public void Dispose()
		{
			Run("bash", Path.Combine(Root, "site.sh"), "stop");
			try { Directory.Delete(work, true); } catch (IOException) { }
		}

		void Run(string file, params string[] args)
		{
			var psi = new ProcessStartInfo(file, string.Join(" ", Array.ConvertAll(args, a => "'" + a + "'")))
			{ UseShellExecute = false };
			psi.EnvironmentVariables["SITE"] = Folder;
			psi.EnvironmentVariables["PORT"] = Port.ToString();
			psi.EnvironmentVariables["FCGI_PORT"] = FreePort().ToString();
			psi.EnvironmentVariables["RUN"] = Path.Combine(work, "run");
			using (var p = Process.Start(psi)) p.WaitForExit();
		}

		static int FreePort()
		{
			var l = new TcpListener(IPAddress.Loopback, 0);
			l.Start();
			int port = ((IPEndPoint)l.LocalEndpoint).Port;
			l.Stop();
			return port;
		}

		static string FindRoot()
		{
			var d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
			while (!File.Exists(Path.Combine(d.FullName, "Zendanex.slnx"))) d = d.Parent;
			return d.FullName;
		}
	}

	/// <summary>A browser of the site: keeps its cookies and posts forms back with their hidden fields.</summary>
	public sealed class Browser : IDisposable
	{
		readonly Site site;
		public readonly CookieContainer Cookies = new CookieContainer();
		readonly HttpClient client;

		public Browser(Site site)
		{
			this.site = site;
			client = new HttpClient(new HttpClientHandler { CookieContainer = Cookies }) { Timeout = TimeSpan.FromSeconds(300) };
		}

		public string Get(string path) { return Send(new HttpRequestMessage(HttpMethod.Get, site.Url(path))); }

		public byte[] GetBytes(string path) { return client.GetByteArrayAsync(site.Url(path)).Result; }

		public string Post(string path, IDictionary<string, string> form)
		{
			return Send(new HttpRequestMessage(HttpMethod.Post, site.Url(path)) { Content = new FormUrlEncodedContent(form) });
		}

		/// <summary>Posts the page's form back: its hidden fields plus the given ones.</summary>
		public string PostBack(string path, string html, IDictionary<string, string> fields)
		{
			var form = new Dictionary<string, string>();
			foreach (Match m in Regex.Matches(html, "<input[^>]*type=\"hidden\"[^>]*name=\"([^\"]*)\"[^>]*value=\"([^\"]*)\"", RegexOptions.IgnoreCase))
				form[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Value);
			foreach (var f in fields) form[f.Key] = f.Value;
			return Post(path, form);
		}

		/// <summary>The final URL of the last response (after redirects).</summary>
		public Uri LastUrl { get; private set; }

		string Send(HttpRequestMessage request)
		{
			try
			{
				using (var r = client.SendAsync(request).Result)
				{
					LastUrl = r.RequestMessage.RequestUri;
					return r.Content.ReadAsStringAsync().Result;
				}
			}
			catch (AggregateException e) { throw e.InnerException; }
		}

		public void Dispose() { client.Dispose(); }
	}
}
