// Part of the stand-in servers (stubs/ActivationServer, stubs/FacebookServer), compiled into each:
// listens on the given prefix and hands every request to answer. Requests are taken through
// BeginGetContext rather than a thread blocked in GetContext, which Mono could crash on when a
// test's domain unloads.
using System;
using System.Net;

static class StandInListener
{
    public static HttpListener Start(string prefix, Action<HttpListenerContext> answer)
    {
        var listener = new HttpListener();
        listener.Prefixes.Add(prefix);
        listener.Start();
        AsyncCallback next = null;
        next = result =>
        {
            try
            {
                var context = listener.EndGetContext(result);
                listener.BeginGetContext(next, null);
                answer(context);
            }
            catch (Exception) { }
        };
        listener.BeginGetContext(next, null);
        return listener;
    }
}
