// Stand-in for the activation server that RequestGenerator posts to (/AKPS/getserialkey.aspx).
// It is not the real service: it holds the private half of the shipped PublicKey.xml, answers
// COMMAND_AUTH with RESPONSE_SUCCESS only when the token decrypts to AUTH_TOKEN, and, being a
// licence server, always refuses a serial with RESPONSE_INVALID_PAYMENT.
// Start: mono ActivationServer.exe PORT   (listens on 127.0.0.1:PORT)
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Web;
using ActivationHandler;

public static class ActivationServer
{
    public static void Main(string[] args)
    {
        Start(int.Parse(args[0]));
        Console.WriteLine("Activation server stand-in on http://127.0.0.1:" + args[0] + "/AKPS/getserialkey.aspx");
        Thread.Sleep(Timeout.Infinite);
    }

    public static HttpListener Start(int port)
    {
        var rsa = new RSACryptoServiceProvider();
        rsa.FromXmlString(File.ReadAllText(Path.Combine(Path.GetDirectoryName(typeof(ActivationServer).Assembly.Location), "PrivateKey.xml")));
        return StandInListener.Start("http://127.0.0.1:" + port + "/AKPS/", context => Answer(context, rsa));
    }

    static void Answer(HttpListenerContext context, RSACryptoServiceProvider rsa)
    {
        string body;
        using (var reader = new StreamReader(context.Request.InputStream))
            body = reader.ReadToEnd();
        var form = HttpUtility.ParseQueryString(body);
        string answer = string.Empty;
        if (form[Constants.REQ_PARAM_COMMAND_CODE] == Constants.COMMAND_AUTH)
        {
            string token = null;
            try { token = Encoding.UTF8.GetString(rsa.Decrypt(Convert.FromBase64String(form[Constants.REQ_PARAM_AUTH_TOKEN]), false)); }
            catch (Exception) { }
            answer = token == Constants.AUTH_TOKEN ? Constants.RESPONSE_SUCCESS : "FAILURE";
        }
        else if (form[Constants.REQ_PARAM_COMMAND_CODE] == Constants.COMMAND_GET_SERIAL)
        {
            answer = Constants.RESPONSE_INVALID_PAYMENT;
        }
        var bytes = Encoding.UTF8.GetBytes(answer);
        context.Response.ContentLength64 = bytes.Length;
        context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        context.Response.Close();
    }
}
