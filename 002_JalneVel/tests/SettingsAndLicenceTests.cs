using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using Xunit;

namespace JalneVel.Tests
{
    public class SettingsAndLicenceTests
    {
        [Fact]
        public void IniRoundTripsLineBreaksTabsAndChinese()
        {
            var value = "第一行\r\n第二\t行 ☆ ● C:\\temp\\n [x]=1";
            Ini.Sets("测试", "值", value, "", true);
            Ini.Sets("测试", "其他", 5, "", true);
            Assert.Equal(value, Ini.Gets("测试", "值", "", "", ""));
            Assert.Equal("5", Ini.Gets("测试", "其他", 0, "", ""));
        }

        [Fact]
        public void IniGivesTheDefaultForAMissingOrEmptyKey()
        {
            Ini.Sets("defaults", "empty", "", "", true);
            Assert.Equal("70", Ini.Gets("defaults", "empty", 70, "", ""));
            Assert.Equal("70", Ini.Gets("no such group", "green", 70, "", ""));
        }

        [Fact]
        public void AnAnswerProvedFromWhatThisSourceHoldsGrantsNothing()
        {
            var address = "http://127.0.0.1:" + NetWorkTests.FreePort() + "/";
            var listener = new HttpListener();
            listener.Prefixes.Add(address);
            listener.Start();
            ThreadPool.QueueUserWorkItem(_ =>
            {
                var context = listener.GetContext();
                // The proof that a server could build without the vendor's secret: date, token and version.
                var d = (long)(DateTime.Now.Date - new DateTime(2021, 8, 8)).TotalDays;
                string md5;
                using (var hash = System.Security.Cryptography.MD5.Create())
                    md5 = BitConverter.ToString(hash.ComputeHash(Encoding.UTF8.GetBytes(d + Ini.Gets("user", "token", "", "", "") + Info.AppV + d))).Replace("-", "");
                var body = Encoding.UTF8.GetBytes("{\"code\":0,\"md5code\":\"" + md5 + "\",\"mess\":\"\",\"auths\":{\"x\":1}}");
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
            });
            try
            {
                Ini.Sets("API_SERVER", "AUTH", address, "", true);
                Assert.Equal(false, Auth.getAuth()[0]);
                Assert.Equal(0, Auth.getAccess("x", false));
            }
            finally
            {
                listener.Close();
            }
        }

        [Fact]
        public void AnUnreachableLicenceServerRefusesWithoutThrowing()
        {
            Ini.Sets("API_SERVER", "AUTH", "http://127.0.0.1:1/", "", true);
            Assert.Equal(new object[] { false, "" }, Auth.getAuth(""));
        }

        [Fact]
        public void LogErrWritesTheErrorToTheLogFile()
        {
            var file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalneVel", "Log.txt");
            var mark = Guid.NewGuid().ToString();
            // Read as an editor would, letting the log go on writing: a reader that denies writers loses the line.
            Func<string> read = () => { using (var reader = new StreamReader(new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))) return reader.ReadToEnd(); };
            Log.Err(new InvalidOperationException(mark), false);
            for (var i = 0; i < 50 && !(File.Exists(file) && read().Contains(mark)); i++)
                Thread.Sleep(100);
            Assert.Contains("InvalidOperationException: " + mark, read());
        }
    }
}
