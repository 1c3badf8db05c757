/*
 * Drives the tray program the way a user would: it builds Aplikacia, clicks its tray-menu items by
 * their text, waits for balloon forms and reads their private fields by reflection, then checks
 * window titles, the settings file and the registry. Each test starts from an emptied data folder.
 * Dispose quits through the menu and also stops the poll timer. Cakaj pumps the message loop while
 * it polls, which lets timers, balloons and navigation events run on the test's thread. The update
 * tests start a copied installed build as a separate mono process and find the processes it starts
 * through /proc.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Web.WebView2.WinForms;
using Microsoft.Win32;
using Xunit;

namespace Brirezo
{
    /// <summary>The tray program's jobs, as a person starts them: menu items, balloons, the window (under Xvfb).</summary>
    [Collection("desktop")]
    public class AplikaciaTests : IDisposable
    {
        /// <summary>
        /// Used to reach private members by reflection: ikona, casovac, web, and the balloon's
        /// title, text and HandleMouseDown.
        /// </summary>
        const BindingFlags Skryte = BindingFlags.NonPublic | BindingFlags.Instance;
        const string Skontroluj = "Skontrolovať upozornenia teraz";
        Aplikacia app;

        public AplikaciaTests()
        {
            // Recreating the folder clears nastavenia.txt, okno.txt, navrat.txt and any downloaded
            // update, so no switch, cookie or window position carries over from the previous test.
            if (Directory.Exists(Program.DataDir)) Directory.Delete(Program.DataDir, true);
            Directory.CreateDirectory(Program.DataDir);
        }

        public void Dispose()
        {
            // Skipped by tests that never build an app, and by tests that set app to null after
            // the app has already ended.
            if (app == null) return;
            // Quit as the menu does; the poll timer is stopped too, since no process end follows here.
            Klikni("Ukončiť Šafár");
            Casovac.Stop();
        }

        /// <summary>
        /// Both properties read fields of the current app, so they fail while app is null.
        /// </summary>
        NotifyIcon Ikona { get { return (NotifyIcon)typeof(Aplikacia).GetField("ikona", Skryte).GetValue(app); } }
        System.Windows.Forms.Timer Casovac { get { return (System.Windows.Forms.Timer)typeof(Aplikacia).GetField("casovac", Skryte).GetValue(app); } }

        ToolStripMenuItem Polozka(string text)
        {
            // Single throws if no item, or more than one item, carries the text, so a renamed menu
            // item fails the test here.
            return Ikona.ContextMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == text);
        }

        void Klikni(string polozka) { Polozka(polozka).PerformClick(); }

        /// <summary>
        /// Returns false on timeout instead of throwing, which leaves the caller's assert to report
        /// the failure.
        /// </summary>
        static bool Cakaj(Func<bool> podmienka, int sekundy = 30)
        {
            var koniec = DateTime.Now.AddSeconds(sekundy);
            while (!podmienka())
            {
                if (DateTime.Now > koniec) return false;
                // DoEvents lets the thread that created the forms handle timer ticks, balloon
                // creation and window events between checks.
                Application.DoEvents();
                Thread.Sleep(20);
            }
            return true;
        }

        static List<Form> Bubliny()
        {
            // Balloons are matched by runtime type name among the open forms.
            return Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "BalloonWindow").ToList();
        }

        /// <summary>Does the step and returns the balloon it brings up, as (title, text, the balloon).</summary>
        static Tuple<string, string, Form> Bublina(Action krok)
        {
            // The snapshot stops a balloon that was already open from being taken as the one this
            // step brings up.
            var predtym = Bubliny();
            krok();
            Form b = null;
            // The lambda assigns b as a side effect: it is the first open balloon that is not in
            // the snapshot.
            Assert.True(Cakaj(() => (b = Bubliny().FirstOrDefault(f => !predtym.Contains(f))) != null), "no balloon");
            Func<string, string> pole = n => (string)b.GetType().GetField(n, Skryte).GetValue(b);
            return Tuple.Create(pole("title"), pole("text"), b);
        }

        static void KlikniNaBublinu(Form b)
        {
            // Invokes the balloon's own mouse-down handler with a left click at (5,5), the path a
            // real click takes.
            b.GetType().GetMethod("HandleMouseDown", Skryte).Invoke(b, new object[] { b, new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0) });
        }

        /// <summary>
        /// Evaluated on every use, so after the app is rebuilt it finds the new window rather than
        /// a disposed one.
        /// </summary>
        static Okno Okno { get { return Application.OpenForms.OfType<Okno>().LastOrDefault(o => !o.IsDisposed); } }

        static void PridajUpozornenie(string id, string druh, string firma, string text, string odkaz)
        {
            // Posts a new alert to the portal with the saved session, so the next check has
            // something new to show.
            var r = (HttpWebRequest)WebRequest.Create("https://app.portal.example/api/upozornenia");
            r.Method = "POST";
            r.Headers["Cookie"] = Nastavenia.Cookie();
            var telo = Encoding.UTF8.GetBytes("{\"id\":\"" + id + "\",\"druh\":\"" + druh + "\",\"firma\":\"" + firma + "\",\"text\":\"" + text + "\",\"uroven\":\"info\",\"odkaz\":\"" + odkaz + "\"}");
            using (var s = r.GetRequestStream()) s.Write(telo, 0, telo.Length);
            // The status is not checked here. GetResponse throws a WebException on an error
            // status, which fails the test.
            r.GetResponse().Close();
        }

        /// <summary>Signs in through the stand-in's Google sign-in, as the program finishes it, and keeps the cookie.</summary>
        static void Prihlas()
        {
            // Fetches the return link from the sign-in start, then exchanges its code with the
            // same method the program uses.
            var v = Program.DokonciGoogle(Servery.OdkazPrihlasenia());
            // Saved as name=value, the form in which the cookie goes into a Cookie header.
            Nastavenia.UlozCookie(v["nazov"] + "=" + v["cookie"]);
        }

        [Fact]
        public void GoogleSignInFinishesFromTheReturnLinkThatStartsTheProgram()
        {
            // Runs as a separate process that receives the return link as an argument, as a
            // browser would pass it. Main stores the link in navrat.txt, and the program finishes
            // the sign-in by itself.
            var p = Process.Start(new ProcessStartInfo("mono", "\"" + typeof(Program).Assembly.Location + "\" --skuska " + Servery.OdkazPrihlasenia())
                { UseShellExecute = false });
            try
            {
                Assert.True(Cakaj(() => !string.IsNullOrEmpty(Nastavenia.Cookie())), "no session cookie");
                // The return file has to be gone once the cookie is saved, which shows it was used
                // and not left for a later start.
                Assert.False(File.Exists(Program.NavratSubor));
                // The kept cookie is a session that the portal knows.
                var r = (HttpWebRequest)WebRequest.Create("https://app.portal.example/api/upozornenia");
                // Redirects are not followed, so a session the portal doesn't know shows up as a
                // redirect status instead of OK.
                r.AllowAutoRedirect = false;
                r.Headers["Cookie"] = Nastavenia.Cookie();
                using (var resp = (HttpWebResponse)r.GetResponse()) Assert.Equal(HttpStatusCode.OK, resp.StatusCode);
            }
            finally { p.Kill(); }
        }

        [Fact]
        public void NewAlertShowsAsBalloonAndItsLinkOpensInTheWindow()
        {
            Prihlas();
            // The two flags are passed in the order Main passes --na-pozadi and --po-aktualizacii,
            // so this is a background start.
            app = new Aplikacia(true, false);
            // The first check only confirms that alerts are on. The alert is added after it, so it
            // counts as new to the second check.
            Assert.StartsWith("Upozornenia sú zapnuté.", Bublina(() => Klikni(Skontroluj)).Item2);
            PridajUpozornenie("b-" + Guid.NewGuid(), "banka", "Pekáreň Klas", "Prišla platba 1 200,00 €.", "/banka/pohyby/90");
            var b = Bublina(() => Klikni(Skontroluj));
            // The title is the kind's heading and the firm, joined by a middle dot.
            Assert.Equal("Banka · Pekáreň Klas", b.Item1);
            Assert.Equal("Prišla platba 1 200,00 €.", b.Item2);
            KlikniNaBublinu(b.Item3);
            // The relative link opens on the program's own host, and the window title is the
            // address followed by " – Šafár".
            Assert.True(Cakaj(() => Okno != null && Okno.Text == "https://app.brirezo.example/banka/pohyby/90 – Šafár"));
        }

        [Fact]
        public void NewAlertShowsOnTheTimersCheckWithoutAClick()
        {
            // A scheduled check holds new alerts back at night (21–07), so the test's clock is put at noon.
            int h = (12 - DateTime.UtcNow.Hour + 24) % 24;
            // h is the number of hours to add to UTC to reach noon. At 15:00 UTC,
            // h=(12−15+24)%24=21, which is above 12, so the zone is Etc/GMT+3, meaning UTC−3 and
            // noon locally. At 08:00 UTC, h=4, so the zone is Etc/GMT-4, meaning UTC+4.
            Environment.SetEnvironmentVariable("TZ", "Etc/GMT" + (h > 12 ? "+" + (24 - h) : "-" + h));
            // Drops the cached local zone so that DateTime.Now follows the new TZ.
            TimeZoneInfo.ClearCachedData();
            Prihlas();
            app = new Aplikacia(true, false);
            // Uses up the start-up balloon, so the timer's balloon is the only new one.
            Bublina(() => Klikni(Skontroluj));
            PridajUpozornenie("u-" + Guid.NewGuid(), "uloha", "Pekáreň Klas", "Dnes o 14:00 porada.", "/kalendar");
            // The first tick comes 20 s after the start; here at once.
            Assert.Equal("Na čo nezabudnúť · Pekáreň Klas", Bublina(() => Casovac.Interval = 1).Item1);
        }

        [Fact]
        public void SwitchedOffAlertKindIsNotShownAndTheSwitchesAreReadBackAtTheNextStart()
        {
            Prihlas();
            app = new Aplikacia(true, false);
            Bublina(() => Klikni(Skontroluj));
            // One click on the checked bank item switches that kind off, as the read-back after
            // the restart confirms.
            Klikni("Upozornenia: pohyby v banke");
            PridajUpozornenie("b-" + Guid.NewGuid(), "banka", "Pekáreň Klas", "Prišla platba 80,00 €.", "/banka/pohyby/91");
            PridajUpozornenie("u-" + Guid.NewGuid(), "uloha", "Kvetinárstvo Ruža", "Zajtra je splatná faktúra.", "/faktury/18");
            // Both alerts are new to this check, yet the first new balloon belongs to the task
            // alert.
            Assert.Equal("Na čo nezabudnúť · Kvetinárstvo Ruža", Bublina(() => Klikni(Skontroluj)).Item1);
            // Quitting and building the app again makes it read the switches back from
            // nastavenia.txt.
            Dispose();
            app = new Aplikacia(true, false);
            Assert.False(Polozka("Upozornenia: pohyby v banke").Checked);
            Assert.True(Polozka("Upozornenia: termíny a úlohy").Checked);
        }

        [Fact]
        public void BalloonOfAFailedCheckDoesNotOpenThePreviousAlertsLink()
        {
            Prihlas();
            app = new Aplikacia(true, false);
            Bublina(() => Klikni(Skontroluj));
            PridajUpozornenie("u-" + Guid.NewGuid(), "uloha", "Pekáreň Klas", "Zajtra je splatná faktúra.", "/faktury/17");
            Assert.StartsWith("Na čo nezabudnúť", Bublina(() => Klikni(Skontroluj)).Item1);
            // A session that the portal no longer knows is redirected: the check reports that and its balloon has no link.
            Nastavenia.UlozCookie("relacia=skoncena");
            var b = Bublina(() => Klikni(Skontroluj));
            Assert.Equal("Nie si prihlásený – otvor Šafár a prihlás sa.", b.Item2);
            KlikniNaBublinu(b.Item3);
            Assert.True(Cakaj(() => Okno != null && Okno.Text == "https://app.brirezo.example/ – Šafár"));
        }

        [Fact]
        public void ClosingTheWindowKeepsTheAppInTheTrayUntilBothAlertTypesAreOff()
        {
            // A foreground start, so the window is shown at once.
            app = new Aplikacia(false, false);
            var okno = Okno;
            Assert.True(okno.Visible);
            // Closing the window only hides it and reports by balloon that the program keeps
            // running.
            Assert.Equal("Šafár beží ďalej pri hodinách", Bublina(() => okno.Close()).Item1);
            Assert.False(okno.Visible);
            Assert.False(okno.IsDisposed);
            // The close saved the window's bounds to okno.txt, ending with its state.
            Assert.EndsWith(",normal", File.ReadAllText(Path.Combine(Program.DataDir, "okno.txt")));
            bool skoncila = false;
            // Aplikacia is the context that Application.Run receives, and ThreadExit fires when it
            // ends.
            app.ThreadExit += delegate { skoncila = true; };
            Klikni("Upozornenia: termíny a úlohy");
            Klikni("Upozornenia: pohyby v banke");
            // Shows the window again, so the next close happens from a visible window.
            app.Ukaz(null);
            // With both alert kinds off, this close disposes the window and ends the app.
            okno.Close();
            Assert.True(okno.IsDisposed);
            Assert.True(skoncila);
            // The app has already ended, so Dispose must not click Quit again.
            app = null;
        }

        [Fact]
        public void WindowComesBackInItsPlaceAndSizeAtTheNextStart()
        {
            app = new Aplikacia(false, false);
            var r = new Rectangle(30, 40, 500, 420);
            // The following Dispose quits the app, and the next start must restore exactly these
            // bounds from okno.txt.
            Okno.Bounds = r;
            Dispose();
            app = new Aplikacia(false, false);
            Assert.Equal(r, Okno.Bounds);
        }

        [Fact]
        public void AutostartOffRemovesTheRunEntryAndOnlyTheInstalledCopyWritesIt()
        {
            const string run = "Software\\Microsoft\\Windows\\CurrentVersion\\Run";
            // Seeds a Run entry of the kind an installed copy writes.
            using (var k = Registry.CurrentUser.CreateSubKey(run)) k.SetValue("Brirezo", "\"" + Program.InstalExe + "\" --na-pozadi");
            app = new Aplikacia(true, false);
            Klikni("Spúšťať pri štarte Windows");
            // The default true shows the key is really stored, with 0.
            Assert.False(Nastavenia.Ano("autostart", true));
            using (var k = Registry.CurrentUser.OpenSubKey(run)) Assert.Null(k.GetValue("Brirezo"));
            // This copy is not the installed one: switching it back on writes nothing.
            Klikni("Spúšťať pri štarte Windows");
            // The default false shows the key now holds 1.
            Assert.True(Nastavenia.Ano("autostart", false));
            using (var k = Registry.CurrentUser.OpenSubKey(run)) Assert.Null(k.GetValue("Brirezo"));
        }

        [Fact]
        public void ForeignAddressesAndGoogleSignInLeaveTheWindow()
        {
            app = new Aplikacia(false, false);
            // Takes the window's WebView2 from a private field to drive navigations directly.
            var web = (WebView2)typeof(Okno).GetField("web", Skryte).GetValue(Okno);
            web.CoreWebView2.Navigate("https://app.brirezo.example/faktury");
            Assert.Equal("https://app.brirezo.example/faktury – Šafár", Okno.Text);
            // The http address and the Google sign-in path are refused in the window, so the title
            // stays on the last allowed address.
            web.CoreWebView2.Navigate("http://app.brirezo.example/");
            web.CoreWebView2.Navigate("https://app.brirezo.example/prihlasenie/google");
            Assert.Equal("https://app.brirezo.example/faktury – Šafár", Okno.Text);
            // The Google sign-in goes through the browser, which hands its return link to this program.
            using (var k = Registry.CurrentUser.OpenSubKey("Software\\Classes\\brirezo\\shell\\open\\command"))
                Assert.Equal("\"" + Application.ExecutablePath + "\" \"%1\"", k.GetValue(""));
        }

        [Fact]
        public void OwnPopUpOpensASecondWindowOnTheRequestedAddress()
        {
            app = new Aplikacia(false, false);
            var web = (WebView2)typeof(Okno).GetField("web", Skryte).GetValue(Okno);
            // Raises NewWindowRequested the way a page's window.open would. The page loads in the
            // window the handler assigns.
            web.CoreWebView2.OpenWindow("https://app.brirezo.example/faktury/17/tlac");
            var druhe = Application.OpenForms.OfType<DruheOkno>().Single();
            // Closed in finally so a failed wait doesn't leave a second window open for later
            // tests.
            try { Assert.True(Cakaj(() => druhe.Text == "https://app.brirezo.example/faktury/17/tlac – Šafár")); }
            finally { druhe.Close(); }
        }

        /// <summary>Installs this build where the program keeps its installed copy and starts it in the background:
        /// its first tick (after 20 s) checks the version.</summary>
        static Process SpustiInstalovanu()
        {
            // The install path is under LocalApplicationData, which the fixture points at a
            // temporary folder through XDG_DATA_HOME.
            string adresar = Path.GetDirectoryName(Program.InstalExe), bin = Path.GetDirectoryName(typeof(Program).Assembly.Location);
            Directory.CreateDirectory(adresar);
            // The WebView2 assembly is copied too, since the process loads its references from the
            // install folder.
            foreach (var f in new[] { "Brirezo.exe", "Microsoft.Web.WebView2.StandIn.dll" })
                File.Copy(Path.Combine(bin, f), Path.Combine(adresar, f), true);
            // --skuska keeps this run away from the autostart entry.
            return Process.Start(new ProcessStartInfo("mono", "\"" + Program.InstalExe + "\" --na-pozadi --skuska") { UseShellExecute = false });
        }

        /// <summary>Ends the started copy and any copy of the installed program that an update started.</summary>
        static void Zastav(Process p)
        {
            if (!p.HasExited) p.Kill();
            // Each loop finds any process with InstalExe as a whole argument followed by another
            // argument, and kills it. It runs at most 50 times, 100 ms apart, so about 5 s.
            for (int i = 0, id; i < 50 && (id = Proces(Program.InstalExe + "\0")) != 0; i++)
            {
                // The process may end between the lookup and the kill, in which case
                // GetProcessById throws ArgumentException.
                try { Process.GetProcessById(id).Kill(); } catch (ArgumentException) { }
                Thread.Sleep(100);
            }
        }

        [Fact]
        public void InstalledCopyDownloadsVerifiesAndReplacesItselfWithTheNewVersion()
        {
            var p = SpustiInstalovanu();
            try
            {
                // The copy quits by itself to hand over to the download. 90 s covers the 20 s
                // first tick plus the download.
                Assert.True(p.WaitForExit(90000), "the installed copy did not quit for the update");
                var stiahnuta = Path.Combine(Program.DataDir, "aktualizacia", "Brirezo-1.6.exe");
                // The kept download must be byte for byte the served file: this build with the
                // version marker appended.
                Assert.Equal(File.ReadAllBytes(Servery.NovaVerzia), File.ReadAllBytes(stiahnuta));
                // The downloaded copy replaces the installed one and starts it again after the update.
                Assert.True(Cakaj(() => { try { return File.ReadAllBytes(Program.InstalExe).SequenceEqual(File.ReadAllBytes(stiahnuta)); } catch (IOException) { return false; } }));
                // Matches InstalExe followed by both flags, NUL-separated as /proc stores
                // arguments, which is the command line Nahrad uses for a restart after an update.
                Assert.True(Cakaj(() => Proces(Program.InstalExe + "\0--na-pozadi\0--po-aktualizacii") != 0), "not restarted");
            }
            finally { Zastav(p); }
        }

        [Fact]
        public void DownloadedUpdateThatDoesNotMatchItsSha256IsRefusedAndDeleted()
        {
            // Makes the portal serve these bytes in place of the version file. The wait below
            // relies on the value being cleared once it has been served.
            StandIn.Portal.Podstrcene = Encoding.UTF8.GetBytes("nie je to Šafár 1.6");
            var p = SpustiInstalovanu();
            try
            {
                Assert.True(Cakaj(() => StandIn.Portal.Podstrcene == null, 60), "nothing downloaded");
                // The copy must still be running 5 s later, because a download whose SHA-256
                // doesn't match is not installed.
                Assert.False(p.WaitForExit(5000), "the installed copy quit to install the damaged update");
                // The refused download must also be deleted from the aktualizacia folder.
                Assert.False(File.Exists(Path.Combine(Program.DataDir, "aktualizacia", "Brirezo-1.6.exe")));
            }
            finally { StandIn.Portal.Podstrcene = null; Zastav(p); }
        }

        /// <summary>The id of a process whose command line holds the text, or 0.</summary>
        static int Proces(string text)
        {
            // Each numeric folder in /proc is a process, and its cmdline file holds its arguments
            // separated by NUL.
            foreach (var d in Directory.GetDirectories("/proc"))
            {
                int id;
                if (!int.TryParse(Path.GetFileName(d), out id)) continue;
                // Processes that end during the scan, or that can't be read, are skipped.
                try { if (File.ReadAllText(Path.Combine(d, "cmdline")).Contains(text)) return id; } catch (IOException) { } catch (UnauthorizedAccessException) { }
            }
            return 0;
        }
    }
}
