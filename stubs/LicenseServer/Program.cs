// Stand-in for CalsaRia's license server, which can't be had here. It listens on this machine
// only and refuses every license code: each request gets 404 Not Found.
using System;
using System.Net;
using System.Text;

namespace LicenseServer
{
	public static class Program
	{
		public const string DefaultPrefix = "http://127.0.0.1:8765/license/";

		public static int Main(string[] args)
		{
			HttpListener listener = Start(args.Length > 0 ? args[0] : DefaultPrefix);
			Console.WriteLine("License server stand-in on " + string.Join(" ", listener.Prefixes) + ", refusing every code; Ctrl+C stops it.");
			System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
			return 0;
		}

		/// <summary>
		/// Starts answering on the prefix (which must end with '/') until the listener is stopped.
		/// </summary>
		public static HttpListener Start(string prefix)
		{
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add(prefix);
			listener.Start();
			listener.BeginGetContext(Answer, listener);
			return listener;
		}

		private static void Answer(IAsyncResult result)
		{
			HttpListener listener = (HttpListener)result.AsyncState;
			HttpListenerContext context;
			try
			{
				context = listener.EndGetContext(result);
				listener.BeginGetContext(Answer, listener);
			}
			catch (Exception e) when (e is HttpListenerException || e is ObjectDisposedException)
			{
				return;
			}
			byte[] body = Encoding.UTF8.GetBytes("license code not found");
			context.Response.StatusCode = 404;
			context.Response.OutputStream.Write(body, 0, body.Length);
			context.Response.Close();
		}
	}
}
