using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;
using System.Windows.Forms;
using Microsoft.Win32;

namespace Brirezo
{
    // Spustenie Šafára: jedna inštancia, výmena za stiahnutú verziu a prihlásenie cez Google mimo okna.
    static class Program
    {
        public const string UdalostZobraz = "Brirezo-zobraz";
        static readonly string Lokalne = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
        public static readonly string DataDir = Path.Combine(Lokalne, "Brirezo");
        // Inštalácia pre jedného používateľa: Run kľúč aj aktualizácia bez práv správcu.
        public static readonly string InstalExe = Path.Combine(Lokalne, "Programs", "Brirezo", "Brirezo.exe");
        public static readonly string NavratSubor = Path.Combine(DataDir, "navrat.txt");
        // --skuska: skúšobné spustenie, ktoré nesiahne na spúšťanie pri štarte Windows.
        public static bool JeSkuska;

        [STAThread]
        static void Main(string[] args)
        {
            var a = new List<string>(args);
            int nahrad = a.IndexOf("--nahrad");
            if (nahrad >= 0) { Nahrad(int.Parse(a[nahrad + 1]), a.Contains("--po-aktualizacii")); return; }
            JeSkuska = a.Contains("--skuska");
            Directory.CreateDirectory(DataDir);
            // Prehliadač po prihlásení cez Google spustí Šafár s odkazom brirezo:…
            string odkaz = a.Find(x => x.StartsWith("brirezo:"));
            if (odkaz != null) File.WriteAllText(NavratSubor, odkaz);
            bool prvy;
            using (var zobraz = new EventWaitHandle(false, EventResetMode.AutoReset, UdalostZobraz, out prvy))
            {
                // Už beží: ten ukáže okno alebo dokončí prihlásenie.
                if (!prvy) { zobraz.Set(); return; }
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new Aplikacia(a.Contains("--na-pozadi"), a.Contains("--po-aktualizacii")));
            }
        }

        // Spustí stiahnutú kópiu, ktorá počká na koniec tohto procesu a nahradí ním inštaláciu.
        public static bool NahradSa(string novyExe, bool poAktualizacii)
        {
            try
            {
                Process.Start(new ProcessStartInfo(novyExe, "--nahrad " + Process.GetCurrentProcess().Id
                    + (poAktualizacii ? " --po-aktualizacii" : "")) { UseShellExecute = false });
                return true;
            }
            catch { return false; }
        }

        static void Nahrad(int stary, bool poAktualizacii)
        {
            try { Process.GetProcessById(stary).WaitForExit(60000); } catch (ArgumentException) { }
            for (int i = 0; ; i++)
            {
                try { File.Copy(Application.ExecutablePath, InstalExe, true); break; }
                catch (IOException) { if (i == 20) return; Thread.Sleep(500); }
            }
            Process.Start(new ProcessStartInfo(InstalExe, "--na-pozadi" + (poAktualizacii ? " --po-aktualizacii" : ""))
                { UseShellExecute = false });
        }

        // Vymení jednorazový kód z odkazu brirezo:…?kod=… za prihlásenie (názov, hodnota a trvanie cookie).
        public static Dictionary<string, object> DokonciGoogle(string odkaz)
        {
            var r = (HttpWebRequest)WebRequest.Create("https://app.brirezo.example/prihlasenie/google/dokonci" + new Uri(odkaz).Query);
            r.Timeout = 30000;
            r.UserAgent = "BrirezoDesktop/1.5 (prihlasenie)";
            r.Accept = "application/json";
            using (WebResponse resp = r.GetResponse())
            using (var sr = new StreamReader(resp.GetResponseStream(), Encoding.UTF8))
                return new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(sr.ReadToEnd());
        }

        // Google nepustí prihlásenie vo WebView2: ide cez prehliadač, ktorý sa vráti odkazom brirezo:…
        public static void ZacniGoogle()
        {
            try
            {
                using (var k = Registry.CurrentUser.CreateSubKey("Software\\Classes\\brirezo"))
                {
                    k.SetValue("", "URL:Šafár");
                    k.SetValue("URL Protocol", "");
                    using (var c = k.CreateSubKey("shell\\open\\command"))
                        c.SetValue("", "\"" + Application.ExecutablePath + "\" \"%1\"");
                }
            }
            catch { }
            OtvorVon("https://app.brirezo.example/prihlasenie/google?aplikacia=windows");
        }

        public static void OtvorVon(string url)
        {
            try { Process.Start(url); } catch { }
        }
    }
}
