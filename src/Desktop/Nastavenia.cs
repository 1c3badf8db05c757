/*
 * Keeps the menu switches and the sign-in cookie as key=value lines in nastavenia.txt in the data
 * folder. Every read loads the whole file again, and every write rewrites it whole, so nothing is
 * cached between calls.
 */
using System.Collections.Generic;
using System.IO;

namespace Brirezo
{
    // Nastavenia z ponuky a cookie prihlásenia, v DataDir\nastavenia.txt po riadkoch kľúč=hodnota.
    static class Nastavenia
    {
        static string Subor { get { return Path.Combine(Program.DataDir, "nastavenia.txt"); } }

        public static bool Ano(string kluc, bool predvolene)
        {
            string h = Citaj(kluc);
            // Only a missing key gives the default. Any stored text other than 1 reads as false.
            return h == null ? predvolene : h == "1";
        }

        public static void Nastav(string kluc, bool hodnota) { Zapis(kluc, hodnota ? "1" : "0"); }

        public static string Cookie() { return Citaj("cookie"); }

        public static void UlozCookie(string cookie) { Zapis("cookie", cookie); }

        static Dictionary<string, string> Nacitaj()
        {
            var d = new Dictionary<string, string>();
            // A missing or unreadable file yields an empty dictionary, so every key then reads as
            // absent.
            try
            {
                foreach (var r in File.ReadAllLines(Subor))
                {
                    int i = r.IndexOf('=');
                    // The line is split at the first '=', so a value may itself hold '='. Lines
                    // with no '=' or with an empty key are skipped, and a later duplicate key
                    // overwrites an earlier one.
                    if (i > 0) d[r.Substring(0, i)] = r.Substring(i + 1);
                }
            }
            catch { }
            return d;
        }

        static string Citaj(string kluc)
        {
            string h;
            return Nacitaj().TryGetValue(kluc, out h) ? h : null;
        }

        static void Zapis(string kluc, string hodnota)
        {
            var d = Nacitaj();
            d[kluc] = hodnota;
            var riadky = new List<string>();
            foreach (var p in d) riadky.Add(p.Key + "=" + p.Value);
            // A failed write is ignored, so the new value is silently lost.
            try { File.WriteAllLines(Subor, riadky.ToArray()); } catch { }
        }
    }
}
