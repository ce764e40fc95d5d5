/*
 * Loads a URL in an off-screen WinForms WebBrowser on its own STA thread and captures the rendered
 * page into a Bitmap, optionally saving it to a file. Generate starts the thread, and _Generate
 * navigates and pumps messages until the DocumentCompleted handler sets finished or the browser
 * reports Complete. WaitTillComplete joins the thread with a timeout and returns whatever bitmap
 * exists by then. The handler captures once, guarded by started, and can first scroll until the
 * page height stops growing. When ClearCookies is set, the handler wipes cookies instead and
 * captures nothing.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.IO;

public class WebsiteToImage : IDisposable
{
    private Bitmap m_Bitmap;
    private string m_Url;
    private string m_FileName = string.Empty;
    private WebBrowser browser;
    private bool finished = false;
    private bool started = false;
    
    /// <summary>
    /// When set, the page is scrolled repeatedly before capture so that content loaded on scroll is
    /// included.
    /// </summary>
    public bool ScrollAndCapture { get; set; }
    public bool ClearCookies { get; set; }
    public bool HidePopup { get; set; }

    public WebsiteToImage(string url)
    {
        this.m_Url = url;
    }

    public WebsiteToImage(string url, string fileName)
    {
        this.m_Url = url;
        this.m_FileName = fileName;
    }

    /// <summary>
    /// Generate must run before WaitTillComplete; otherwise this field is null when joined.
    /// </summary>
    System.Threading.Thread m_thread;
    public void Generate()
    {
        m_thread = new System.Threading.Thread(_Generate);
        // WebBrowser is an ActiveX control and needs a single-threaded apartment.
        m_thread.SetApartmentState(System.Threading.ApartmentState.STA);
        m_thread.Start();
    }

    /// <summary>
    /// Global.Timeout is in minutes, and 0 selects a two-minute wait. If the thread is still
    /// running when the wait ends, the returned bitmap may be null.
    /// </summary>
    public Bitmap WaitTillComplete()
    {
        if (FacebookInfoBot.Global.Timeout == 0)
            m_thread.Join(new TimeSpan(0, 2, 0));
        else
            m_thread.Join(new TimeSpan(0, FacebookInfoBot.Global.Timeout, 0));
        return this.m_Bitmap;
    }

    /// <summary>
    /// Deletes each file in the user's cookies folder whose text contains facebook.com; the empty
    /// catch skips files that cannot be read or deleted.
    /// </summary>
    public static void DoClearCookies()
    {
        String cookiesDir = Environment.GetFolderPath(Environment.SpecialFolder.Cookies);
        string[] files = System.IO.Directory.GetFiles(cookiesDir);

        foreach (string file in files)
        {
            bool fileLineContains = false;
            try
            {
                using (StreamReader reader = new StreamReader(file))
                {
                    fileLineContains = reader.ReadToEnd().Contains("facebook.com");
                    reader.Close();
                }

                if (fileLineContains == true)
                {
                    File.Delete(file);
                }
            }
            catch (Exception) { }
        }
    }

    /// <summary>
    /// Runs on the STA thread with a fixed 1920x1080 viewport. Any exception ends the run silently,
    /// and the browser is disposed in finally either way.
    /// </summary>
    private void _Generate()
    {
        try
        {
            if (ClearCookies)
                DoClearCookies();

            browser = new WebBrowser();
            browser.ScriptErrorsSuppressed = true;

            browser.Width = 1920;
            browser.Height = 1080;
            browser.Navigate(m_Url);

            // Events are delivered only while DoEvents pumps messages below, so the handler runs
            // on this thread inside that loop.
            browser.DocumentCompleted += WebBrowser_DocumentCompleted;

            // The inner loop polls every 100 ms; the outer loop re-checks after a 500 ms pause
            // before the thread ends.
            do
            {
                while (!finished && browser.ReadyState != WebBrowserReadyState.Complete)
                { System.Windows.Forms.Application.DoEvents(); System.Threading.Thread.Sleep(100); }
                System.Threading.Thread.Sleep(500);
            }
            while (!finished && browser.ReadyState != WebBrowserReadyState.Complete);
        }
        catch (Exception) { }
        finally
        {
            if (browser != null)
                browser.Dispose();
        }
    }

    /// <summary>
    /// started lets only the first call that sees a Complete browser do any work; later
    /// DocumentCompleted events return at once.
    /// </summary>
    private void WebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
    {
        try
        {
            WebBrowser web = (WebBrowser)sender;

            if (started)
                return;

            if (web.ReadyState != WebBrowserReadyState.Complete)
                return;

            started = true;

            // In cookie-clearing mode, the handler runs a script URL, clears Document.Cookie,
            // deletes the cookie files on disk and sets finished without capturing.
            if (ClearCookies)
            {
                web.Navigate("javascript:void((function(){var a,b,c,e,f;f=0;a=document.cookie.split('; ');for(e=0;e<a.length&&a[e];e++){f++;for(b='.'+location.host;b;b=b.replace(/^(?:%5C.|[^%5C.]+)/,'')){for(c=location.pathname;c;c=c.replace(/.$/,'')){document.cookie=(a[e]+'; domain='+b+'; path='+c+'; expires='+new Date((new Date()).getTime()-1e11).toGMTString());}}}})())");
                System.Threading.Thread.Sleep(100);
                System.Windows.Forms.Application.DoEvents();
                web.Document.Cookie = null;
                DoClearCookies();
                finished = true;
                return;
            }
            // Waits out any navigation still in progress, pumping messages so that the page can
            // finish.
            while (web.ReadyState != WebBrowserReadyState.Complete) { System.Threading.Thread.Sleep(100); System.Windows.Forms.Application.DoEvents(); }

            // Each round scrolls to the bottom, records the body height, waits up to 100 × 100 ms
            // (10 s) for it to change, then waits for Complete. The loop ends when the height
            // after that wait equals the recorded one, for example 3000 and 3000.
            if (ScrollAndCapture)
            {
                int lastPos = 0, attempts = 0;
                Rectangle rect = new Rectangle(0, 0, web.Document.Body.ScrollRectangle.Width, web.Document.Body.ScrollRectangle.Height);

                do
                {
                    Application.DoEvents();
                    web.Document.Body.ScrollIntoView(false);
                    Application.DoEvents();
                    rect = new Rectangle(0, 0, web.Document.Body.ScrollRectangle.Width, web.Document.Body.ScrollRectangle.Height);
                    lastPos = rect.Height;
                    for (attempts = 0; attempts < 100; attempts++)
                    {
                        System.Threading.Thread.Sleep(100);
                        Application.DoEvents();
                        if (lastPos != web.Document.Body.ScrollRectangle.Height)
                            break;
                    }
                    do { Application.DoEvents(); System.Threading.Thread.Sleep(100); }
                    while (web.ReadyState != WebBrowserReadyState.Complete);
                }                while (lastPos != web.Document.Body.ScrollRectangle.Height);
            }

            // Disabling scrollbars and sizing the client area to the full scroll width and bottom
            // makes the control lay out the whole page, which is then drawn into a bitmap of the
            // same size.
            web.ScrollBarsEnabled = false;
            web.ClientSize = new Size(web.Document.Body.ScrollRectangle.Width, web.Document.Body.ScrollRectangle.Bottom);
            this.m_Bitmap = new Bitmap(web.Document.Body.ScrollRectangle.Width, web.Document.Body.ScrollRectangle.Bottom);
            // Draws the browser's ActiveX instance onto a white background through IViewObject.
            NativeMethods.GetImage(web.ActiveXInstance, this.m_Bitmap, Color.White);

            // m_FileName stays empty with the one-argument constructor, so in that case nothing is
            // saved.
            if (m_FileName.Length > 0)
            {
                this.m_Bitmap.SaveJPG100(m_FileName);
            }
        }
        catch (Exception) { }
    }

    private void HideLoginPopup()
    {
        HtmlElement head = browser.Document.GetElementsByTagName("head")[0];
        HtmlElement scriptEl = browser.Document.CreateElement("script");
        string js = "function hideit() { var el = document.getElementById('timelineSignUpDialog'); if(el) el.style.display = 'none'; }";
        scriptEl.InnerHtml = js;
        head.AppendChild(scriptEl);
        browser.Document.InvokeScript("hideit");
    }

    /// <summary>
    /// Releases only the captured bitmap, since _Generate disposes the browser itself. A bitmap
    /// returned earlier by WaitTillComplete is the same object, so it is disposed too.
    /// </summary>
    public void Dispose()
    {
        this.Dispose(true);
        GC.SuppressFinalize(this);
    }

    protected virtual void Dispose(bool disposing)
    {
        if (disposing)
        {
            if (m_Bitmap != null)
            {
                m_Bitmap.Dispose();
                m_Bitmap = null;
            }
        }
    }

    /// <summary>
    /// The finalizer passes false, so it touches no managed objects.
    /// </summary>
    ~WebsiteToImage()
    {
        Dispose(false);
    }
}
