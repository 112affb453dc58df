/*
 * Main takes the application root as the parent of the folder the executable runs from, creates an
 * ASP.NET application domain there and gets a Program instance inside it. Because that instance
 * lives in the other domain, Program derives from MarshalByRefObject, and calls to Serve cross the
 * boundary. Serve runs one request for run.axd, and Handler answers it with three lines of
 * NorteRenMisc results.
 */
using System;
using System.IO;
using System.Web;
using System.Web.Hosting;
using PridaDex;

namespace PridaDexExample
{
    // Plays the ASP.NET host: serves one request over the application folder, the one that holds
    // web.config and this program's bin folder, and prints the answer.
    public class Program : MarshalByRefObject
    {
        public static void Main(string[] args)
        {
            string name = args.Length > 0 ? args[0] : "layout.xml";
            // TrimEnd drops the trailing separator so GetDirectoryName returns the parent of the
            // bin folder, for example /app/bin/ gives /app/bin and then /app.
            string root = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar));
            Program host = (Program)ApplicationHost.CreateApplicationHost(typeof(Program), "/", root);
            Console.Write(host.Serve(name));
        }

        public string Serve(string name)
        {
            StringWriter response = new StringWriter();
            // The name is URL-encoded so characters such as & or = stay inside the single name
            // parameter that Handler reads back.
            HttpRuntime.ProcessRequest(new SimpleWorkerRequest("run.axd", "name=" + HttpUtility.UrlEncode(name), response));
            return response.ToString();
        }
    }

    public class Handler : IHttpHandler
    {
        public bool IsReusable { get { return false; } }

        public void ProcessRequest(HttpContext context)
        {
            context.Response.Write("IsAspNetApp: " + NorteRenMisc.IsAspNetApp() + "\n");
            context.Response.Write("AspNetAppRoot: " + NorteRenMisc.AspNetAppRoot() + "\n");
            context.Response.Write("GetRealFileName: " + NorteRenMisc.GetRealFileName(context.Request.QueryString["name"]) + "\n");
        }
    }
}
