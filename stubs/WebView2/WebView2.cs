// Stand-in for the WebView2 control (Microsoft.Web.WebView2.Core and .WinForms) where the Edge WebView2
// runtime can't be had, as under Mono. It renders no page: it shows the address it was sent to, keeps the
// cookies of each user-data folder in a file there, raises NavigationStarting, DocumentTitleChanged and
// NavigationCompleted as a navigation would, and loads a requested new window's page in the window handed back.
// Only the members that the tray program uses are here.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;

namespace Microsoft.Web.WebView2.Core
{
    public class CoreWebView2EnvironmentOptions { }

    public class CoreWebView2Environment
    {
        // Environments on one user-data folder share its cookies, kept in a file there as the profile on disk keeps them,
        // so they outlast the process; the file is read again when an environment on the folder is created.
        static readonly Dictionary<string, CoreWebView2CookieManager> profiles = new Dictionary<string, CoreWebView2CookieManager>();
        internal CoreWebView2CookieManager Cookies = new CoreWebView2CookieManager(null);

        public static Task<CoreWebView2Environment> CreateAsync(string browserExecutableFolder = null,
            string userDataFolder = null, CoreWebView2EnvironmentOptions options = null)
        {
            var e = new CoreWebView2Environment();
            if (userDataFolder != null)
            {
                Directory.CreateDirectory(userDataFolder);
                if (!profiles.ContainsKey(userDataFolder)) profiles[userDataFolder] = new CoreWebView2CookieManager(Path.Combine(userDataFolder, "cookies.txt"));
                e.Cookies = profiles[userDataFolder];
                e.Cookies.Read();
            }
            return Task.FromResult(e);
        }
    }

    public class CoreWebView2
    {
        readonly Control view;
        internal string Source;

        internal CoreWebView2(CoreWebView2Environment environment, Control view)
        {
            CookieManager = environment.Cookies;
            this.view = view;
        }

        public CoreWebView2Settings Settings { get; } = new CoreWebView2Settings();
        public CoreWebView2CookieManager CookieManager { get; }
        // Without a page, the title is the address, as a browser shows for a page with no title.
        public string DocumentTitle { get { return Source ?? ""; } }

        public event EventHandler<CoreWebView2NavigationStartingEventArgs> NavigationStarting;
        public event EventHandler<CoreWebView2NavigationCompletedEventArgs> NavigationCompleted;
        public event EventHandler<CoreWebView2NewWindowRequestedEventArgs> NewWindowRequested;
        public event EventHandler<object> DocumentTitleChanged;
        public event EventHandler<object> WindowCloseRequested;

        public void Navigate(string uri)
        {
            var starting = new CoreWebView2NavigationStartingEventArgs { Uri = uri };
            NavigationStarting?.Invoke(this, starting);
            if (starting.Cancel) return;
            Source = uri;
            view.Invalidate();
            DocumentTitleChanged?.Invoke(this, null);
            NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs());
        }

        // What a page's window.open raises; without a page, only a test's own call does. The requested page loads in
        // the NewWindow that the handler assigns, when its deferral completes or, if it takes none, when it returns.
        internal void OpenWindow(string uri)
        {
            var e = new CoreWebView2NewWindowRequestedEventArgs { Uri = uri };
            NewWindowRequested?.Invoke(this, e);
            if (!e.Deferred) e.Load();
        }
    }

    public class CoreWebView2Settings
    {
        public string UserAgent { get; set; } = "Mozilla/5.0 (WebView2 stand-in)";
        public bool AreDevToolsEnabled { get; set; } = true;
        public bool IsStatusBarEnabled { get; set; } = true;
    }

    public enum CoreWebView2CookieSameSiteKind { Lax }

    public class CoreWebView2Cookie
    {
        internal CoreWebView2Cookie(string name) { Name = name; }
        public string Name { get; }
        public string Value { get; set; }
        internal string Domain, Path;
        public bool IsSecure { get; set; }
        public bool IsHttpOnly { get; set; }
        public CoreWebView2CookieSameSiteKind SameSite { get; set; }
        public DateTime Expires { get; set; } = DateTime.MaxValue;
    }

    public class CoreWebView2CookieManager
    {
        readonly List<CoreWebView2Cookie> jar = new List<CoreWebView2Cookie>();
        readonly string file;

        internal CoreWebView2CookieManager(string file) { this.file = file; }

        // One cookie a line: name, value, domain, path, secure, http-only and expiry (ticks), tab-separated.
        internal void Read()
        {
            jar.Clear();
            if (!File.Exists(file)) return;
            foreach (var l in File.ReadAllLines(file))
            {
                var p = l.Split('\t');
                jar.Add(new CoreWebView2Cookie(p[0]) { Value = p[1], Domain = p[2], Path = p[3], IsSecure = p[4] == "1",
                    IsHttpOnly = p[5] == "1", Expires = new DateTime(long.Parse(p[6])) });
            }
        }

        public CoreWebView2Cookie CreateCookie(string name, string value, string Domain, string Path)
        {
            return new CoreWebView2Cookie(name) { Value = value, Domain = Domain, Path = Path };
        }

        public void AddOrUpdateCookie(CoreWebView2Cookie cookie)
        {
            jar.RemoveAll(c => c.Name == cookie.Name && c.Domain == cookie.Domain && c.Path == cookie.Path);
            jar.Add(cookie);
            if (file != null)
                File.WriteAllLines(file, jar.ConvertAll(c => string.Join("\t", c.Name, c.Value, c.Domain, c.Path,
                    c.IsSecure ? "1" : "0", c.IsHttpOnly ? "1" : "0", c.Expires.Ticks.ToString())));
        }

        // The cookies that a request to the address would carry: its host, its path, not expired, secure ones over https only.
        public Task<List<CoreWebView2Cookie>> GetCookiesAsync(string uri)
        {
            var u = new Uri(uri);
            return Task.FromResult(jar.FindAll(c => string.Equals(c.Domain, u.Host, StringComparison.OrdinalIgnoreCase)
                && u.AbsolutePath.StartsWith(c.Path) && c.Expires > DateTime.Now && (!c.IsSecure || u.Scheme == "https")));
        }
    }

    public class CoreWebView2NavigationStartingEventArgs : EventArgs
    {
        public string Uri { get; internal set; }
        public bool Cancel { get; set; }
    }

    public class CoreWebView2NavigationCompletedEventArgs : EventArgs { }

    public class CoreWebView2Deferral
    {
        readonly Action complete;
        internal CoreWebView2Deferral(Action complete) { this.complete = complete; }
        public void Complete() { complete(); }
    }

    public class CoreWebView2NewWindowRequestedEventArgs : EventArgs
    {
        internal bool Deferred;
        public string Uri { get; internal set; }
        public bool Handled { get; set; }
        public CoreWebView2 NewWindow { internal get; set; }
        public CoreWebView2Deferral GetDeferral() { Deferred = true; return new CoreWebView2Deferral(Load); }
        internal void Load() { NewWindow?.Navigate(Uri); }
    }
}

namespace Microsoft.Web.WebView2.WinForms
{
    public class WebView2 : Control
    {
        public Color DefaultBackgroundColor { get { return BackColor; } set { BackColor = value; } }
        public CoreWebView2 CoreWebView2 { get; private set; }

        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            if (CoreWebView2 == null) CoreWebView2 = new CoreWebView2(environment ?? new CoreWebView2Environment(), this);
            return Task.FromResult(0);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            TextRenderer.DrawText(e.Graphics, "WebView2 stand-in (no page is rendered)\n\n" + (CoreWebView2?.Source ?? ""),
                Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}
