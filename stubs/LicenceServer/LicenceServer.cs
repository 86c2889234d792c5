// Stand-in for the vendor's licence server (the address in the setting API_SERVER/AUTH).
// The real server can't be had here; this one answers every licence request with a refusal.
using System;
using System.Net;
using System.Text;

namespace LicenceServer
{
    public class Server
    {
        private readonly HttpListener listener = new HttpListener();

        /// <summary>Listens on http://127.0.0.1:port/ while the process runs.</summary>
        public Server(int port)
        {
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            listener.BeginGetContext(Answer, null);
        }

        private void Answer(IAsyncResult result)
        {
            HttpListenerContext context;
            try
            {
                context = listener.EndGetContext(result);
                listener.BeginGetContext(Answer, null);
            }
            catch (Exception ex) when (ex is HttpListenerException || ex is ObjectDisposedException)
            {
                return;
            }
            var body = Encoding.UTF8.GetBytes("{\"code\":1,\"mess\":\"No licence for this user.\"}");
            context.Response.ContentType = "application/json; charset=utf-8";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }

        public static void Main(string[] args)
        {
            var port = args.Length > 0 ? int.Parse(args[0]) : 8318;
            new Server(port);
            Console.WriteLine("Licence stand-in refusing every licence at http://127.0.0.1:" + port + "/ (Ctrl+C ends it).");
            System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
        }
    }
}
