// A plain stand-in, written for this project, for the webhook service that vallavan's chat, translation
// and game-score sync post JSON to (an n8n workflow and a sheet script that can't be had here). It listens
// on this machine only (default http://127.0.0.1:5678/webhook/, the plug-in's WebhookBaseUrl and
// ScoreSyncUrl settings). A score post ("score" in the body) is appended to scores.txt beside the program
// and answered {"ok":true}; any other post is answered {"answer": ...} naming the webhook and the text
// it received (the "name" or "user_question" field), since no language model stands behind it.
// Usage: mono webhook.exe [prefix]
using System;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json.Linq;

namespace WebhookStandIn
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            var prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:5678/webhook/";
            var log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "scores.txt");
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add(prefix);
                listener.Start();
                Console.WriteLine("webhook stand-in listening on " + prefix);
                while (true)
                {
                    var ctx = listener.GetContext();
                    string reply;
                    int status = 200;
                    try
                    {
                        var body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                        var json = JObject.Parse(body);
                        var hook = ctx.Request.Url.AbsolutePath.Substring(new Uri(prefix).AbsolutePath.Length);
                        if (json["score"] != null)
                        {
                            File.AppendAllText(log, DateTime.Now.ToString("s") + "\t" + json["name"] + "\t" + json["email"] + "\t" + json["phone"] + "\t" + json["score"] + Environment.NewLine);
                            reply = new JObject { ["ok"] = true }.ToString();
                        }
                        else
                        {
                            var text = (string)(json["name"] ?? json["user_question"]) ?? "";
                            reply = new JObject { ["answer"] = "[" + hook + "] " + text }.ToString();
                        }
                        Console.WriteLine(ctx.Request.HttpMethod + " " + ctx.Request.Url.AbsolutePath + " " + body.Replace("\n", " "));
                    }
                    catch (Exception ex)
                    {
                        status = 400;
                        reply = new JObject { ["error"] = ex.Message }.ToString();
                    }
                    var bytes = Encoding.UTF8.GetBytes(reply);
                    try
                    {
                        ctx.Response.StatusCode = status;
                        ctx.Response.ContentType = "application/json";
                        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        ctx.Response.Close();
                    }
                    catch (ObjectDisposedException) { } // Mono has answered it already (411 to a post with no length)
                }
            }
        }
    }
}
