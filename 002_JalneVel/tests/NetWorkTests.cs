/*
 * Starts WebServices.Server once on a free loopback port and points the shared settings file's
 * DISTRICT and FONT addresses at it. The tests then check NetWork's district, font-note and SVG
 * lookups against that server.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Xunit;

namespace JalneVel.Tests
{
    /// <summary>The library's web clients against the stand-in stubs/WebServices, started here on a free port.</summary>
    public class NetWorkTests
    {
        /// <summary>
        /// A static initializer, so every test in the class shares one server.
        /// </summary>
        private static readonly string address = Start();

        private static string Start()
        {
            var port = FreePort();
            new WebServices.Server(port);
            return "http://127.0.0.1:" + port + "/";
        }

        /// <summary>A port of this machine that nothing listens on now.</summary>
        internal static int FreePort()
        {
            // Port 0 lets the system choose a port, and stopping the listener releases it for the
            // server.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        public NetWorkTests()
        {
            // xUnit builds a new instance for each test, so this runs before every test and puts
            // FONT back after the cache test points it elsewhere.
            Ini.Sets("API_SERVER", "DISTRICT", address + "v3/config/district", "", true);
            Ini.Sets("API_SERVER", "FONT", address + "api/", "", true);
        }

        [Fact]
        public void GetCityGivesTheDistrictCode()
        {
            Assert.Equal("330100", NetWork.GetCity("杭州"));
        }

        [Fact]
        public void GetFontCopyRightGivesTheFontsNote()
        {
            Assert.Contains("SIL Open Font License", NetWork.GetFontCopyRight("思源黑体"));
        }

        [Fact]
        public void GetWordSvgGivesTheSvgOfEachCharacter()
        {
            var svg = NetWork.GetWordSvg("一十");
            Assert.StartsWith("<svg", (string)svg["一"]);
            Assert.StartsWith("<svg", (string)svg["十"]);
        }

        [Fact]
        public void GetCityGivesNullOnAFailureStatus()
        {
            // A failure status from the district service gives null rather than an exception.
            Assert.Null(NetWork.GetCity("火星"));
        }

        [Fact]
        public void GetFontCopyRightSaysSoForAnUnknownFont()
        {
            Assert.StartsWith("暂无关于此字体的任何信息", NetWork.GetFontCopyRight("无此字体"));
        }

        [Fact]
        public void GetFontCopyRightAnswersAgainFromItsCache()
        {
            var note = NetWork.GetFontCopyRight("站酷快乐体");
            // Nothing listens on port 1, so the second answer can only come from NetWork's cache.
            Ini.Sets("API_SERVER", "FONT", "http://127.0.0.1:1/", "", true);
            Assert.Equal(note, NetWork.GetFontCopyRight("站酷快乐体"));
        }
    }
}
