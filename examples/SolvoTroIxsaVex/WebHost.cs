// Stand-in for xsp4, which does not start on this Mono (its server class needs TLS types that Mono.Security no
// longer has): serves the web/ folder on a local port, running .aspx pages through ASP.NET's own hosting
// (System.Web.Hosting) and sending other files as they are. Plain: GET only, one request at a time.
//   MONO_IOMAP=all mono SolvoTroIxsaVex.Example.exe --serve [port]
using System;
using System.IO;
using System.Net;
using System.Web;
using System.Web.Hosting;

namespace SolvoTroIxsaVex.Example
{
	/// <summary>Runs in the web application's domain: processes one page request.</summary>
	public class PageHost : MarshalByRefObject
	{
		private class Request : SimpleWorkerRequest
		{
			internal MemoryStream Body = new MemoryStream();
			internal string ContentType = "text/html";

			internal Request(string page, string query) : base(page, query, TextWriter.Null) { }

			public override void SendResponseFromMemory(byte[] data, int length)
			{
				Body.Write(data, 0, length);
			}

			public override void SendKnownResponseHeader(int index, string value)
			{
				if (index == HeaderContentType)
					ContentType = value;
			}
		}

		public byte[] Process(string page, string query, out string contentType)
		{
			Request request = new Request(page, query);
			HttpRuntime.ProcessRequest(request);
			contentType = request.ContentType;
			return request.Body.ToArray();
		}

		public override object InitializeLifetimeService()
		{
			return null;
		}
	}

	internal static class WebHost
	{
		internal static void Serve(string root, int port)
		{
			root = Path.GetFullPath(root);
			PageHost host = (PageHost)ApplicationHost.CreateApplicationHost(typeof(PageHost), "/", root);
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
			listener.Start();
			Console.WriteLine("Serving " + root + " at http://127.0.0.1:" + port + "/Default.aspx");
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				try
				{
					string path = context.Request.Url.AbsolutePath.TrimStart('/');
					if (path.Length == 0)
						path = "Default.aspx";
					string contentType;
					byte[] body;
					if (path.EndsWith(".aspx", StringComparison.OrdinalIgnoreCase))
						body = host.Process(path, context.Request.Url.Query.TrimStart('?'), out contentType);
					else
					{
						body = File.ReadAllBytes(Path.Combine(root, path));
						contentType = MimeMapping.GetMimeMapping(path);
					}
					context.Response.ContentType = contentType;
					context.Response.OutputStream.Write(body, 0, body.Length);
				}
				catch (Exception e)
				{
					context.Response.StatusCode = e is FileNotFoundException || e is DirectoryNotFoundException ? 404 : 500;
				}
				context.Response.Close();
			}
		}
	}
}
