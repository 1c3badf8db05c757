using System;
using System.IO;
using System.Net;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Brirezo
{
    /// <summary>
    /// Gives the tray program a data folder of its own (XDG_DATA_HOME, read by Mono for LocalApplicationData) and starts
    /// the stand-in servers, with the two HTTPS hosts on 127.0.0.1:443 (hosts entry and certificate: stubs/start-desktop.sh setup).
    /// The version file that the stand-in serves is this build with a marker appended, so a replaced copy can be told apart.
    /// </summary>
    public class Servery : IDisposable
    {
        public static readonly string Domov = Path.Combine(Path.GetTempPath(), "brirezo-desktop-tests");
        public static readonly string NovaVerzia = StandIn.Http.DataFile("Brirezo-1.6.exe");
        readonly StandIn.Server server;

        public Servery()
        {
            if (Directory.Exists(Domov)) Directory.Delete(Domov, true);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Domov);
            File.Copy(typeof(Program).Assembly.Location, NovaVerzia, true);
            File.AppendAllText(NovaVerzia, "verzia 1.6");
            server = StandIn.Server.Start(8766, "app.portal.example,app.brirezo.example");
        }

        /// <summary>The return link that the stand-in's Google sign-in hands the browser.</summary>
        public static string OdkazPrihlasenia()
        {
            var r = (HttpWebRequest)WebRequest.Create("https://app.brirezo.example/prihlasenie/google?aplikacia=windows");
            r.AllowAutoRedirect = false;
            using (var resp = r.GetResponse()) return resp.Headers["Location"];
        }

        public void Dispose() { server.Stop(); }
    }

    [CollectionDefinition("desktop")]
    public class DesktopCollection : ICollectionFixture<Servery> { }
}
