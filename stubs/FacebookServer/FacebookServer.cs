// Stand-in for Facebook, which can't be had here. Its sign-in dialog is a plain stand-in that
// redirects at once to the redirect address with a token it issues; each Graph request is answered
// from a JSON data file (request path -> answer) and only when it carries that token. Pictures are
// served from the "files" folder beside the data file.
// Start: mono FacebookServer.exe PORT DATA.json   (listens on 127.0.0.1:PORT)
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using Newtonsoft.Json.Linq;

public static class FacebookServer
{
    public static void Main(string[] args)
    {
        Start(int.Parse(args[0]), args[1]);
        Console.WriteLine("Facebook stand-in on http://127.0.0.1:" + args[0] + "/");
        Thread.Sleep(Timeout.Infinite);
    }

    public static HttpListener Start(int port, string dataFile)
    {
        var data = JObject.Parse(File.ReadAllText(dataFile));
        var files = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(dataFile)), "files");
        var token = Guid.NewGuid().ToString("N");
        return StandInListener.Start("http://127.0.0.1:" + port + "/", context => Answer(context, data, files, token));
    }

    static void Answer(HttpListenerContext context, JObject data, string files, string token)
    {
        var request = context.Request;
        var response = context.Response;
        var path = request.Url.AbsolutePath.Trim('/');
        byte[] body;
        if (path == "dialog/oauth")
        {
            response.Redirect(request.QueryString["redirect_uri"] + "#access_token=" + token + "&expires_in=3600");
            body = new byte[0];
        }
        else if (path == "connect/login_success.html")
        {
            body = Encoding.UTF8.GetBytes("<html><body>Signed in.</body></html>");
        }
        else if (path.StartsWith("files/") && File.Exists(Path.Combine(files, Path.GetFileName(path))))
        {
            body = File.ReadAllBytes(Path.Combine(files, Path.GetFileName(path)));
        }
        else if (request.QueryString["access_token"] != token)
        {
            response.StatusCode = 400;
            body = Error("Invalid OAuth access token.", 190);
        }
        else if (data[path] == null)
        {
            response.StatusCode = 404;
            body = Error("Unknown path components: /" + path, 2500);
        }
        else
        {
            body = Encoding.UTF8.GetBytes(data[path].ToString());
        }
        response.ContentLength64 = body.Length;
        response.OutputStream.Write(body, 0, body.Length);
        response.Close();
    }

    static byte[] Error(string message, int code)
    {
        return Encoding.UTF8.GetBytes(new JObject { ["error"] = new JObject { ["message"] = message, ["type"] = "OAuthException", ["code"] = code } }.ToString());
    }
}
