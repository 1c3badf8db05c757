/*
 * Hosts the web app in a WinForms window built on WebView2 and keeps that browser confined to the
 * app's own https host. Other http, https and mailto links go out through Program.OtvorVon, and
 * pages on the own host may open extra DruheOkno windows. Init creates the shared environment in
 * Prostredie on Load, and the DruheOkno windows reuse it, so it must finish first. Nastav applies
 * the same settings and navigation rules to every view. Window bounds are kept in okno.txt under
 * Program.DataDir, and cookies go to Nastavenia after each navigation.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;

namespace Brirezo
{
    // Hlavné okno — webová appka v zdieľanom prostredí WebView2.
    class Okno : Form
    {
        readonly WebView2 web;
        readonly Aplikacia app;
        readonly string zaciatok;
        /// <summary>
        /// Holds a sign-in that Prihlas received before the view was ready, as name, value and max
        /// age in text. Init replays it once and then clears it.
        /// </summary>
        string[] cakajucePrihlasenie;

        /// <summary>
        /// Set once Init succeeds. DruheOkno passes it to EnsureCoreWebView2Async, so the new
        /// windows share profile and cookies with this window.
        /// </summary>
        public static CoreWebView2Environment Prostredie;

        string SuborOkna { get { return Path.Combine(Program.DataDir, "okno.txt"); } }

        public Okno(Aplikacia app, string odkaz)
        {
            this.app = app;
            zaciatok = odkaz;
            Text = "Šafár";
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
            BackColor = Color.FromArgb(243, 245, 248);
            MinimumSize = new Size(420, 400);
            StartPosition = FormStartPosition.CenterScreen;
            Size = new Size(1280, 840);
            // Runs before the view is added, so saved bounds replace the centred 1280x840 default
            // only when they load and fit a screen.
            NacitajOkno();

            web = new WebView2();
            web.Dock = DockStyle.Fill;
            web.DefaultBackgroundColor = BackColor;
            Controls.Add(web);

            Load += (s, e) => Init();
            FormClosing += (s, e) =>
            {
                UlozOkno();
                // Pri zatvorení používateľom môže appka ostať bežať pri hodinách;
                // okno sa vtedy len skryje.
                if (e.CloseReason == CloseReason.UserClosing && app.OstanPriHodinach())
                {
                    e.Cancel = true;
                    Hide();
                }
            };
            FormClosed += (s, e) => app.OknoZavrete();
        }

        public void Prihlas(string nazov, string hodnota, int maxAge)
        {
            // Before Init finishes there is no cookie manager, so the call is parked instead of
            // dropped; a later call replaces an earlier parked one.
            if (web.CoreWebView2 == null) { cakajucePrihlasenie = new[] { nazov, hodnota, maxAge.ToString() }; return; }
            var c = web.CoreWebView2.CookieManager.CreateCookie(nazov, hodnota, "app.brirezo.example", "/");
            c.IsSecure = true;
            c.IsHttpOnly = true;
            c.SameSite = CoreWebView2CookieSameSiteKind.Lax;
            // Local time plus max age, e.g. maxAge 3600 gives a cookie that expires one hour from
            // now.
            c.Expires = DateTime.Now.AddSeconds(maxAge);
            web.CoreWebView2.CookieManager.AddOrUpdateCookie(c);
            // Reloads the root so the page picks up the new cookie.
            web.CoreWebView2.Navigate("https://app.brirezo.example/");
            Activate();
        }

        public void Otvor(string odkaz)
        {
            // Calls made before Init completes are ignored.
            if (web.CoreWebView2 != null) web.CoreWebView2.Navigate(Adresa(odkaz));
        }

        /// <summary>
        /// Turns a link into a full address: null or empty gives the root, "/ucet" gives the own
        /// host plus "/ucet", and anything else is returned unchanged.
        /// </summary>
        static string Adresa(string odkaz)
        {
            if (string.IsNullOrEmpty(odkaz)) return "https://app.brirezo.example/";
            if (odkaz.StartsWith("/")) return "https://app.brirezo.example" + odkaz;
            return odkaz;
        }

        async void Init()
        {
            try
            {
                Directory.CreateDirectory(Program.DataDir);
                // Keeps the WebView2 user data under Program.DataDir.
                Prostredie = await CoreWebView2Environment.CreateAsync(null, Path.Combine(Program.DataDir, "WebView2"));
                await web.EnsureCoreWebView2Async(Prostredie);
            }
            catch (Exception e)
            {
                // Any failure here, including a missing runtime, is reported as the runtime
                // missing, and the window then closes.
                if (MessageBox.Show("Chýba súčasť Windows „Microsoft Edge WebView2“ (" + e.Message + ").\n\nOtvoriť stránku na stiahnutie?",
                    "Šafár", MessageBoxButtons.YesNo, MessageBoxIcon.Error) == DialogResult.Yes)
                    Program.OtvorVon("https://developer.microsoft.com/microsoft-edge/webview2/");
                Close();
                return;
            }

            var c = web.CoreWebView2;
            Nastav(c, this);
            // Cookies are saved again after every finished navigation, whether it succeeded or
            // failed.
            c.NavigationCompleted += (s, e) => UlozCookie();

            // A parked sign-in wins over the start link, because Prihlas navigates to the root
            // itself.
            if (cakajucePrihlasenie != null)
            {
                var p = cakajucePrihlasenie; cakajucePrihlasenie = null;
                Prihlas(p[0], p[1], int.Parse(p[2]));
            }
            else
            {
                c.Navigate(Adresa(zaciatok));
            }
        }

        // Nastavenia konkrétneho CoreWebView2 — používa hlavné okno aj okná,
        // ktoré appka otvorí samostatne.
        public static void Nastav(CoreWebView2 c, Form f)
        {
            // Appends a marker to the default user agent instead of replacing it.
            c.Settings.UserAgent = c.Settings.UserAgent + " BrirezoDesktop/1.5";
            c.Settings.AreDevToolsEnabled = false;
            c.Settings.IsStatusBarEnabled = false;

            // Nové okná na vlastnej doméne idú do druhého okna v tom istom prostredí.
            // Cudzí web ide do prehliadača, okno sa netvorí.
            c.NewWindowRequested += (s, e) =>
            {
                // Foreign pages never get a window. Own-host and about: requests go to DruheOkno,
                // which completes the deferral.
                if (!JeBrirezo(e.Uri) && !e.Uri.StartsWith("about:"))
                {
                    e.Handled = true;
                    OtvorVPrehliadaci(e.Uri);
                    return;
                }
                var odklad = e.GetDeferral();
                var okno = new DruheOkno(f, e, odklad);
                okno.Show();
            };

            // Prihlásenie cez Google ide mimo okna; navigácia na cudzí web
            // sa zruší a otvorí v prehliadači.
            c.NavigationStarting += (s, e) =>
            {
                Uri u;
                // Only the own host's exact path /prihlasenie/google is caught; the query string
                // is ignored.
                if (JeBrirezo(e.Uri) && Uri.TryCreate(e.Uri, UriKind.Absolute, out u) && u.AbsolutePath == "/prihlasenie/google")
                {
                    e.Cancel = true;
                    Program.ZacniGoogle();
                    return;
                }
                // data:, about: and blob: stay inside because they carry no foreign host.
                if (!JeBrirezo(e.Uri) && !e.Uri.StartsWith("data:") && !e.Uri.StartsWith("about:") && !e.Uri.StartsWith("blob:"))
                {
                    e.Cancel = true;
                    OtvorVPrehliadaci(e.Uri);
                }
            };

            c.DocumentTitleChanged += (s, e) =>
            {
                var t = c.DocumentTitle;
                // E.g. "Faktúry" becomes "Faktúry – Šafár", a title that already contains the name
                // is kept as it is, and an empty title shows just the name.
                f.Text = string.IsNullOrEmpty(t) ? "Šafár" : (t.Contains("Šafár") ? t : t + " – Šafár");
            };
        }

        async void UlozCookie()
        {
            try
            {
                var zoznam = await web.CoreWebView2.CookieManager.GetCookiesAsync("https://app.brirezo.example/");
                var sb = new StringBuilder();
                foreach (var c in zoznam)
                {
                    if (sb.Length > 0) sb.Append("; ");
                    // Builds a header-style string such as "a=1; b=2" from the own host's cookies.
                    sb.Append(c.Name).Append('=').Append(c.Value);
                }
                Nastavenia.UlozCookie(sb.ToString());
            }
            catch { }
        }

        static void OtvorVPrehliadaci(string url)
        {
            Uri u;
            // Other schemes, and strings that are not absolute URIs, are silently dropped.
            if (Uri.TryCreate(url, UriKind.Absolute, out u)
                && (u.Scheme == Uri.UriSchemeHttp || u.Scheme == Uri.UriSchemeHttps || u.Scheme == Uri.UriSchemeMailto))
                Program.OtvorVon(url);
        }

        public static bool JeBrirezo(string url)
        {
            Uri u;
            // Plain http on the same host is false; the host comparison ignores case.
            return Uri.TryCreate(url, UriKind.Absolute, out u)
                && u.Scheme == "https" && string.Equals(u.Host, "app.brirezo.example", StringComparison.OrdinalIgnoreCase);
        }

        void NacitajOkno()
        {
            try
            {
                // Expects "x,y,width,height,max|normal", e.g. "100,50,1280,840,normal". A missing
                // file or bad number leaves the defaults.
                var p = File.ReadAllText(SuborOkna).Split(',');
                var r = new Rectangle(int.Parse(p[0]), int.Parse(p[1]), int.Parse(p[2]), int.Parse(p[3]));
                // okno, ktorého monitor už neexistuje, by zostalo mimo obrazovky — posunieme na centrum
                foreach (var mon in Screen.AllScreens)
                    if (mon.WorkingArea.IntersectsWith(r)) { StartPosition = FormStartPosition.Manual; Bounds = r; break; }
                // Maximizing applies even when the saved rectangle fits no screen.
                if (p.Length > 4 && p[4] == "max") WindowState = FormWindowState.Maximized;
            }
            catch { }
        }

        void UlozOkno()
        {
            try
            {
                // A hidden window skips saving, so the last visible layout stays in the file.
                if (!Visible) return;
                // When maximized or minimized, RestoreBounds keeps the normal-size rectangle, so
                // maximizing later restores a sensible size.
                var b = WindowState == FormWindowState.Normal ? Bounds : RestoreBounds;
                File.WriteAllText(SuborOkna, b.X + "," + b.Y + "," + b.Width + "," + b.Height + "," +
                    (WindowState == FormWindowState.Maximized ? "max" : "normal"));
            }
            catch { }
        }
    }

    // Nové okno otvorené stránkou: rovnaké nastavenia ako hlavné okno
    // a to isté prostredie WebView2.
    class DruheOkno : Form
    {
        readonly WebView2 web;

        public DruheOkno(Form rodic, CoreWebView2NewWindowRequestedEventArgs poziadavka, CoreWebView2Deferral odklad)
        {
            Text = "Šafár";
            Icon = rodic.Icon;
            BackColor = rodic.BackColor;
            MinimumSize = new Size(420, 400);
            StartPosition = FormStartPosition.Manual;
            var r = rodic.WindowState == FormWindowState.Normal ? rodic.Bounds : rodic.RestoreBounds;
            // Offsets by 40 and shrinks by 80 with a floor, e.g. a 1280x840 parent gives 1200x760,
            // and an 800x600 parent gives 900x600.
            Bounds = new Rectangle(r.X + 40, r.Y + 40, Math.Max(900, r.Width - 80), Math.Max(600, r.Height - 80));

            web = new WebView2();
            web.Dock = DockStyle.Fill;
            web.DefaultBackgroundColor = BackColor;
            Controls.Add(web);

            Load += async (s, e) =>
            {
                try
                {
                    await web.EnsureCoreWebView2Async(Okno.Prostredie);
                    var c = web.CoreWebView2;
                    Okno.Nastav(c, this);
                    // Lets the page's window.close() close this form.
                    c.WindowCloseRequested += (dole, uz) => Close();
                    // NewWindow must be set before the deferral completes so the page's opener
                    // gets this view.
                    poziadavka.NewWindow = c;
                    poziadavka.Handled = true;
                }
                catch
                {
                    poziadavka.Handled = true;
                    // If the view cannot start, the requested address opens outside instead.
                    Program.OtvorVon(poziadavka.Uri);
                    Close();
                }
                finally { odklad.Complete(); }
            };
        }
    }
}
