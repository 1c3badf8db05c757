/*
 * Runs as a tray icon with no main window. It polls a web API for notifications about deadlines,
 * tasks and bank movements, shows unseen ones as balloon tips, and checks for, downloads and
 * installs newer versions of itself. Network work runs on the thread pool, and a dedicated thread
 * waits on a named event. Both hand their results back to the UI thread through BeginInvoke on a
 * hidden control, so all icon, menu and window state is touched on that thread. A forms timer
 * drives notification checks, version checks and retries of a pending install. Closing the window
 * or choosing Exit ends in Ukonci, which stops the message loop.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Web.WebView2.Core;

namespace Brirezo
{
    // Beží ako ikonka pri hodinách – bez okna. Kontroluje, čo ti Šafár na
    // webe oznamuje (termín v kalendári, nové platby v banke), a upozorní ťa.
    // Na webe je to isté hlásenie ako bublina v prehliadači.
    internal class Aplikacia : ApplicationContext
    {
        private readonly NotifyIcon ikona = new NotifyIcon();
        /// <summary>
        /// Hidden control used only as a marshalling target. Background code calls BeginInvoke on
        /// it so its delegates run on the UI thread that created its handle.
        /// </summary>
        private readonly Control vlakno = new Control();
        private readonly System.Windows.Forms.Timer casovac = new System.Windows.Forms.Timer();
        /// <summary>
        /// Named auto-reset event, so each Set wakes the waiter thread exactly once. It is opened
        /// by name from Program.UdalostZobraz, so code outside this instance can signal it.
        /// </summary>
        private readonly EventWaitHandle zobraz;
        /// <summary>
        /// Current window, or null when none exists. Ukaz recreates it when it is null or disposed.
        /// </summary>
        private Okno okno;
        /// <summary>
        /// Link opened when the user clicks the most recent balloon. Every balloon sets it, and
        /// null means the window opens without navigating.
        /// </summary>
        private string odkazBubliny;
        /// <summary>
        /// Set by Ukonci. OstanPriHodinach and OknoZavrete read it to decide against staying in the
        /// tray.
        /// </summary>
        private bool konci = false;
        private ToolStripMenuItem mUlohy, mBanka, mStart;
        private string aktualizacia;   // cesta k stiahnutej novšej verzii
        /// <summary>
        /// Counts timer ticks. The version check runs when the pre-increment value is a multiple of
        /// 16, so on ticks 1, 17, 33 and so on.
        /// </summary>
        private int tiky;
        /// <summary>
        /// Link from the last handled sign-in return, so a repeated signal with the same link only
        /// shows the window.
        /// </summary>
        private string poslednyNavrat;
        /// <summary>
        /// Makes Ukonci run its shutdown steps once, however often it is called.
        /// </summary>
        private bool ukoncene = false;

        public Aplikacia(bool naPozadi, bool poAktualizacii)
        {
            // Forces creation of the handle on the UI thread now. BeginInvoke from other threads
            // needs an existing handle and otherwise throws.
            vlakno.CreateControl();
            ikona.Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath);
            ikona.Text = "Šafár";

            var menu = new ContextMenuStrip();
            ToolStripItem otvor = menu.Items.Add("Otvoriť Šafár", null, delegate { Ukaz(null); });
            otvor.Font = new Font(otvor.Font, FontStyle.Bold);
            menu.Items.Add("Skontrolovať upozornenia teraz", null, delegate { Kontroluj(true); });
            menu.Items.Add("Aktualizácie (verzia 1.5)", null,
                delegate { SkontrolujVerziu(true); });
            menu.Items.Add(new ToolStripSeparator());
            // The three toggles are persisted under the keys "uloha", "banka" and "autostart", and
            // all default to on.
            mUlohy = Prepinac(menu, "Upozornenia: termíny a úlohy", "uloha", true);
            mBanka = Prepinac(menu, "Upozornenia: pohyby v banke", "banka", true);
            mStart = Prepinac(menu, "Spúšťať pri štarte Windows", "autostart", true);
            mStart.CheckedChanged += delegate { NastavSpustanie(); };
            menu.Items.Add(new ToolStripSeparator());
            menu.Items.Add("Ukončiť Šafár", null, delegate { Ukonci(); });

            ikona.ContextMenuStrip = menu;
            ikona.DoubleClick += delegate { Ukaz(null); };
            ikona.BalloonTipClicked += delegate { Ukaz(odkazBubliny); };
            ikona.Visible = true;

            // Rewrites or removes the Run entry on every launch, not only when the toggle changes.
            NastavSpustanie();

            zobraz = new EventWaitHandle(false, EventResetMode.AutoReset, Program.UdalostZobraz);
            // Waiter thread that blocks until the named event is signalled. It then either
            // finishes a pending sign-in return or just shows the window. When BeginInvoke throws,
            // for example after the control is disposed, the loop ends. It is a background thread,
            // so it does not keep the process alive.
            var bezec = new Thread(delegate()
            {
                while (true)
                {
                    zobraz.WaitOne();
                    try { vlakno.BeginInvoke((MethodInvoker)delegate {
                        if (!SpracujNavrat()) Ukaz(null); }); }
                    catch { break; }
                }
            });
            bezec.IsBackground = true;
            bezec.Start();

            Microsoft.Win32.SystemEvents.PowerModeChanged += delegate(object s,
                PowerModeChangedEventArgs e)
            {
                // After waking from sleep, the next tick comes after one minute. That tick sets
                // the interval back to 15 minutes.
                if (e.Mode == PowerModes.Resume)
                {
                    // kontrola skoro po prebudení zo spánku
                    vlakno.BeginInvoke((MethodInvoker)delegate { casovac.Interval = 60 * 1000; });
                }
            };
            // Hneď po spustení; neskôr raz za 15 minút (a po návrate zo spánku
            // skoro znova). Verzia sa kontroluje každý 16. tik.
            casovac.Interval = 20 * 1000;
            // The first tick fires 20 seconds after start. Every tick then resets the interval to
            // 15 minutes. Example: tiky 0 runs a version check, tiky 1 through 15 only retry a
            // pending install, and tiky 16 checks the version again.
            casovac.Tick += delegate
            {
                casovac.Interval = 15 * 60 * 1000;
                Kontroluj(false);
                if (tiky++ % 16 == 0)
                    SkontrolujVerziu(false);
                else if (aktualizacia != null)
                    SkusNainstalovat();
            };
            casovac.Start();

            // Po návrate z Google účtu dokončí prihlásenie bežiaci program.
            bool navrat = SpracujNavrat();
            // A sign-in return already shows the window, so the window opens here only for a
            // normal, non-background start.
            if (!navrat && !naPozadi) Ukaz(null);
            if (poAktualizacii)
            {
                odkazBubliny = null;
                ikona.ShowBalloonTip(6000, "Šafár",
                    "Šafár bol aktualizovaný na verziu 1.5.",
                    ToolTipIcon.Info);
            }
        }

        // --- verzie a aktualizácie --------------------------------------

        private static bool Novsia(string verzia)
        {
            Version o, teraz;
            // Compares as System.Version, so "1.10" is newer than "1.5" because 10 > 5. A string
            // that cannot be parsed counts as not newer, so it triggers no download.
            return Version.TryParse(verzia, out o) && Version.TryParse("1.5", out teraz) && o > teraz;
        }

        private void SkontrolujVerziu(bool rucne)
        {
            // Evaluated on the UI thread before queueing. Only a copy running from the installed
            // path downloads updates; other copies just report the new version.
            bool nainstalovane = string.Equals(Application.ExecutablePath, Program.InstalExe,
                StringComparison.OrdinalIgnoreCase);
            ThreadPool.QueueUserWorkItem(delegate
            {
                string sprava = null, subor = null, verzia = null;
                try
                {
                    var r = (HttpWebRequest)WebRequest.Create("https://app.portal.example/api/aplikacia-windows");
                    r.Timeout = 20000;
                    r.UserAgent = "BrirezoDesktop/1.5 (aktualizacia)";
                    Dictionary<string, object> info;
                    using (WebResponse resp = r.GetResponse())
                    using (var sr = new StreamReader(resp.GetResponseStream(), Encoding.UTF8))
                        info = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(
                            sr.ReadToEnd());
                    // A missing key throws KeyNotFoundException, which the catch below reports as
                    // a failed check.
                    verzia = info["verzia"].ToString();
                    if (!Novsia(verzia))
                        sprava = "Máš najnovšiu verziu 1.5.";
                    else if (!nainstalovane)
                        sprava = "Je nová verzia " + verzia + " (skúšobné spustenie sa neaktualizuje).";
                    else
                    {
                        string adresar = Path.Combine(Program.DataDir, "aktualizacia");
                        Directory.CreateDirectory(adresar);
                        // Saved by version number under the data directory. File.Create overwrites
                        // an earlier download of the same version.
                        subor = Path.Combine(adresar, "Brirezo-" + verzia + ".exe");
                        var stiahni = (HttpWebRequest)WebRequest.Create("https://app.portal.example/"
                            + info["adresa"].ToString().TrimStart('/'));
                        stiahni.Timeout = 120000;
                        stiahni.UserAgent = r.UserAgent;
                        using (WebResponse resp = stiahni.GetResponse())
                        using (Stream src = resp.GetResponseStream())
                        using (FileStream dst = File.Create(subor))
                            src.CopyTo(dst);
                        // Hex SHA-256 of the saved file, with dashes removed and lowercased. Both
                        // sides are lowercased, so the server may send either case. On a mismatch
                        // the file is deleted and no install follows.
                        string kontrolny;
                        using (var sha = SHA256.Create())
                        using (FileStream f = File.OpenRead(subor))
                            kontrolny = BitConverter.ToString(sha.ComputeHash(f)).Replace("-", "").ToLowerInvariant();
                        if (kontrolny != info["sha256"].ToString().ToLowerInvariant())
                        {
                            File.Delete(subor);
                            subor = null;
                            sprava = "Stiahnutá aktualizácia bola poškodená, skúsim to neskôr.";
                        }
                    }
                }
                catch (Exception e)
                {
                    // Any failure leaves subor null, so nothing is installed. The message is shown
                    // only for a manual check.
                    subor = null;
                    sprava = "Aktualizáciu sa nepodarilo skontrolovať: " + e.Message;
                }
                try
                {
                    vlakno.BeginInvoke((MethodInvoker)delegate
                    {
                        // Automatic checks that find nothing new stay silent. A downloaded file is
                        // installed at once unless the window is open, in which case the balloon
                        // announces an install on close.
                        if (subor != null)
                        {
                            aktualizacia = subor;
                            if (!SkusNainstalovat())
                            {
                                // Nainštaluje sa hneď, ako používateľ zatvorí okno.
                                odkazBubliny = null;
                                ikona.ShowBalloonTip(8000, "Šafár – nová verzia " + verzia,
                                    "Nainštaluje sa sama, keď zatvoríš okno Šafára.", ToolTipIcon.Info);
                            }
                        }
                        else if (rucne && sprava != null)
                        {
                            odkazBubliny = null;
                            ikona.ShowBalloonTip(6000, "Šafár", sprava, ToolTipIcon.Info);
                        }
                    });
                }
                catch { }
            });
        }

        /// <summary>
        /// Returns true only when Program.NahradSa accepted the file and the app is shutting down.
        /// It drops a path whose file no longer exists and defers while the window is visible.
        /// Timer ticks, the version check and OstanPriHodinach call it repeatedly until it
        /// succeeds.
        /// </summary>
        private bool SkusNainstalovat()
        {
            if (aktualizacia == null || !File.Exists(aktualizacia))
            {
                aktualizacia = null;
                return false;
            }
            // Keď niekde ešte ľudia pracujú v okne Šafára, počká sa.
            if (okno != null && !okno.IsDisposed && okno.Visible)
                return false;
            // Stiahnutá kópia to robí sama: program sa vypne, vymení sa a spustí
            // znova — bez jediného kliknutia.
            if (!Program.NahradSa(aktualizacia, true)) return false;
            aktualizacia = null;
            Ukonci();
            return true;
        }

        // --- nastavenia z ponuky --------------------------------------

        private ToolStripMenuItem Prepinac(ContextMenuStrip menu, string text, string kluc, bool predvolene)
        {
            // Menu item whose checked state is read from Nastavenia under kluc and written back on
            // every change. CheckOnClick lets a click toggle it.
            var m = new ToolStripMenuItem(text);
            m.CheckOnClick = true;
            m.Checked = Nastavenia.Ano(kluc, predvolene);
            m.CheckedChanged += delegate { Nastavenia.Nastav(kluc, m.Checked); };
            menu.Items.Add(m);
            return m;
        }

        // Spúšťanie pri štarte Windows (bez okna), s udržiavanou cestou.
        private void NastavSpustanie()
        {
            if (Program.JeSkuska) return;
            try
            {
                // Per-user Run key, with --na-pozadi so the autostarted copy starts without
                // opening the window. When the toggle is on but this copy is not the installed
                // one, the existing value is left unchanged. Registry errors are ignored.
                using (var kluc = Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run"))
                {
                    // Spúšťanie pri štarte platí len pre nainštalovanú verziu.
                    bool nainstalovane = string.Equals(Application.ExecutablePath, Program.InstalExe,
                        StringComparison.OrdinalIgnoreCase);
                    if (mStart.Checked && nainstalovane)
                        kluc.SetValue("Brirezo", "\"" + Program.InstalExe + "\" --na-pozadi");
                    else if (!mStart.Checked)
                        kluc.DeleteValue("Brirezo", false);
                }
            }
            catch { }
        }

        // --- okno ------------------------------------------------------

        public void Ukaz(string odkaz)
        {
            // A new window receives the link at construction. An existing one navigates only if a
            // link is given, and is shown and restored if minimized. Activate brings it to the
            // front in both cases.
            if (okno == null || okno.IsDisposed)
            {
                okno = new Okno(this, odkaz);
                okno.Show();
            }
            else
            {
                if (odkaz != null) okno.Otvor(odkaz);
                okno.Show();
                if (okno.WindowState == FormWindowState.Minimized)
                    okno.WindowState = FormWindowState.Normal;
            }
            okno.Activate();
        }

        // --- prihlásenie cez Google ------------------------------------

        // Po návrate z Google účtu v prehliadači prečíta odkaz zo súboru
        // a dokončí prihlásenie.
        private bool SpracujNavrat()
        {
            string odkaz;
            try
            {
                // The link is read and the file deleted in one step, so one return is consumed
                // once. A missing file or an IO error returns false, and the caller then treats
                // the signal as a plain show request.
                if (!File.Exists(Program.NavratSubor)) return false;
                odkaz = File.ReadAllText(Program.NavratSubor).Trim();
                File.Delete(Program.NavratSubor);
            }
            catch { return false; }
            Ukaz(null);
            if (odkaz == poslednyNavrat) return true;
            poslednyNavrat = odkaz;
            ThreadPool.QueueUserWorkItem(delegate
            {
                Dictionary<string, object> vysledok = null;
                // Any exception leaves vysledok null, which produces the failure balloon below.
                try { vysledok = Program.DokonciGoogle(odkaz); }
                catch { }
                try
                {
                    vlakno.BeginInvoke((MethodInvoker)delegate
                    {
                        if (vysledok == null || !vysledok.ContainsKey("cookie"))
                        {
                            odkazBubliny = null;
                            ikona.ShowBalloonTip(6000, "Šafár",
                                "Prihlásenie cez Google sa nepodarilo, skús to znova.", ToolTipIcon.Warning);
                        }
                        else
                        {
                            // Ensures a window exists again before Prihlas, because the user may
                            // have closed it while the sign-in was finishing.
                            Ukaz(null);
                            okno.Prihlas(Convert.ToString(vysledok["nazov"]), Convert.ToString(vysledok["cookie"]),
                                Convert.ToInt32(vysledok["max_age"]));
                        }
                    });
                }
                catch { }
            });
            return true;
        }

        /// <summary>
        /// Tells the caller whether the app should keep running in the tray. It answers false when
        /// exiting or when both notification kinds are off. The install attempt is posted rather
        /// than called directly, so it runs after the current call returns.
        /// </summary>
        public bool OstanPriHodinach()
        {
            // Bez okna: ak je stiahnutá kópia hotová, aktualizuje sa sama.
            if (aktualizacia != null && !konci)
                vlakno.BeginInvoke((MethodInvoker)delegate { SkusNainstalovat(); });
            if (konci || (!mUlohy.Checked && !mBanka.Checked)) return false;
            // The explanatory balloon is shown only once ever, remembered through the
            // "info_hodiny" setting.
            if (!Nastavenia.Ano("info_hodiny", false))
            {
                Nastavenia.Nastav("info_hodiny", true);
                ikona.ShowBalloonTip(8000, "Šafár beží ďalej pri hodinách",
                    "Aby ťa mohol upozorniť na termíny a nové platby. " +
                    "Ukončíš ho pravým klikom na túto ikonu → Ukončiť.",
                    ToolTipIcon.Info);
                odkazBubliny = null;
            }
            return true;
        }

        /// <summary>
        /// Clears the window reference, and exits when no notification kind is enabled or shutdown
        /// is already in progress.
        /// </summary>
        public void OknoZavrete()
        {
            okno = null;
            if (konci || (!mUlohy.Checked && !mBanka.Checked))
                Ukonci();
        }

        private void Ukonci()
        {
            if (ukoncene) return;
            ukoncene = true;
            konci = true;
            // The reference is cleared before Close. Hiding and disposing the icon removes it from
            // the tray, and ExitThread ends the application context's message loop.
            Okno k = okno;
            okno = null;
            if (k != null && !k.IsDisposed) k.Close();
            ikona.Visible = false;
            ikona.Dispose();
            ExitThread();
        }

        // --- kontrola upozornení --------------------------------------

        private void Kontroluj(bool rucne)
        {
            // Automatic checks are skipped when both kinds are off, while manual checks always
            // run. The toggle states are captured on the UI thread so Vyhodnot uses the values
            // from when the check started.
            if (!rucne && !mUlohy.Checked && !mBanka.Checked) return;
            string cookie = Nastavenia.Cookie();
            if (string.IsNullOrEmpty(cookie))
            {
                if (rucne)
                {
                    odkazBubliny = null;
                    ikona.ShowBalloonTip(5000, "Šafár", "Najprv sa v Šafári prihlás.", ToolTipIcon.Info);
                }
                return;
            }
            bool uloha = mUlohy.Checked, banka = mBanka.Checked;
            ThreadPool.QueueUserWorkItem(delegate
            {
                List<Dictionary<string, object>> zoznam = null;
                string chyba = null;
                try { zoznam = Stiahni(cookie); }
                catch (Exception e) { chyba = e.Message; }
                try
                {
                    vlakno.BeginInvoke((MethodInvoker)delegate
                    {
                        Vyhodnot(zoznam, chyba, rucne, uloha, banka);
                    });
                }
                catch { }
            });
        }

        private static List<Dictionary<string, object>> Stiahni(string cookie)
        {
            var r = (HttpWebRequest)WebRequest.Create("https://app.portal.example/api/upozornenia");
            // With redirects disabled, a logged-out redirect arrives as a non-200 response and
            // returns null. Vyhodnot reports that as not signed in, while 4xx and 5xx responses
            // throw and are reported with their message.
            r.AllowAutoRedirect = false;                 // odhlásenie presmeruje na /
            r.Timeout = 30000;
            r.Headers["Cookie"] = cookie;
            r.UserAgent = "BrirezoDesktop/1.5 (upozornenia)";
            r.Accept = "application/json";
            using (var resp = (HttpWebResponse)r.GetResponse())
            {
                if (resp.StatusCode != HttpStatusCode.OK) return null;
                using (var sr = new StreamReader(resp.GetResponseStream(), Encoding.UTF8))
                {
                    var ser = new JavaScriptSerializer();
                    var data = ser.Deserialize<Dictionary<string, object>>(sr.ReadToEnd());
                    var zoznam = new List<Dictionary<string, object>>();
                    foreach (object o in (ArrayList)data["upozornenia"])
                        zoznam.Add((Dictionary<string, object>)o);
                    return zoznam;
                }
            }
        }

        /// <summary>
        /// Returns the value as text, or "" when it is missing or null. Anything over 200
        /// characters becomes 197 characters plus an ellipsis, so 250 characters become 198.
        /// </summary>
        private static string S(Dictionary<string, object> d, string k)
        {
            object v;
            string s = d.TryGetValue(k, out v) && v != null ? v.ToString() : "";
            return s.Length > 200 ? s.Substring(0, 197) + "…" : s;
        }

        private void Vyhodnot(List<Dictionary<string, object>> zoznam, string chyba,
            bool rucne, bool uloha, bool banka)
        {
            if (zoznam == null)
            {
                if (rucne)
                {
                    odkazBubliny = null;
                    ikona.ShowBalloonTip(6000, "Šafár",
                        chyba != null ? "Kontrola sa nepodarila: " + chyba
                                      : "Nie si prihlásený – otvor Šafár a prihlás sa.",
                        ToolTipIcon.Warning);
                }
                return;
            }

            string subor = Path.Combine(Program.DataDir, "videne.txt");
            // Without the seen-ids file, this is the first run. Every current id is recorded and
            // nothing is announced.
            bool prvenstvo = !File.Exists(subor);
            var videne = new HashSet<string>();
            try { foreach (var r in File.ReadAllLines(subor)) videne.Add(r); } catch { }

            int hod = DateTime.Now.Hour;
            // Night means 21:00 through 06:59.
            bool noc = hod >= 21 || hod < 7;

            var nove = new HashSet<string>();
            var hlaska = new List<Dictionary<string, object>>();
            foreach (var p in zoznam)
            {
                string id = S(p, "id");
                bool nove1 = !videne.Contains(id);
                // During automatic night checks, unseen items are neither recorded nor announced,
                // so they surface on the first daytime check.
                if (nove1 && noc && !prvenstvo && !rucne) continue;   // v noci sa neukladá ani nehlási
                // Only ids in the current list are written back, so ids the server no longer
                // returns are forgotten. Items whose kind is switched off are still recorded, so
                // they are not announced if the kind is turned on later.
                nove.Add(id);
                string druh = S(p, "druh");
                // Any druh other than "banka" counts as a task.
                bool zap = druh == "banka" ? banka : uloha;
                if (nove1 && !prvenstvo && zap) hlaska.Add(p);
            }
            try { File.WriteAllLines(subor, new List<string>(nove).ToArray()); } catch { }

            if (hlaska.Count == 1)
            {
                // Presne to isté hlásenie ako na webe.
                var p = hlaska[0];
                // The title depends on the kind and adds the company name. The icon is Error when
                // uroven is "chyba", otherwise Warning.
                bool banka1 = S(p, "druh") == "banka";
                odkazBubliny = S(p, "odkaz");
                ikona.ShowBalloonTip(10000, (banka1 ? "Banka" : "Na čo nezabudnúť") + " · " + S(p, "firma"),
                    S(p, "text"),
                    S(p, "uroven") == "chyba" ? ToolTipIcon.Error : ToolTipIcon.Warning);
            }
            else if (hlaska.Count > 1)
            {
                // Lists at most four texts. With six items, four bullets appear plus a trailing "…
                // a ďalšie", and the title shows 6. Clicking opens the first item's link.
                var txt = new StringBuilder();
                for (int i = 0; i < hlaska.Count && i < 4; i++)
                    txt.AppendLine("• " + S(hlaska[i], "text"));
                if (hlaska.Count > 4) txt.Append("… a ďalšie");
                odkazBubliny = S(hlaska[0], "odkaz");
                ikona.ShowBalloonTip(10000, "Šafár – " + hlaska.Count + " nové upozornenia",
                    txt.ToString().Trim(), ToolTipIcon.Info);
            }
            else if (rucne)
            {
                // Only manual checks report that nothing is new, with a different message on the
                // first run.
                odkazBubliny = null;
                ikona.ShowBalloonTip(5000, "Šafár",
                    prvenstvo ? "Upozornenia sú zapnuté. Odteraz ťa Šafár upozorní na nové termíny a platby."
                              : "Nič nové. Upozorním ťa, keď niečo pribudne.",
                    ToolTipIcon.Info);
            }
        }
    }
}
