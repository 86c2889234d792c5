using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using Newtonsoft.Json.Linq;

namespace JalneVel
{
    /// <summary>
    /// The licence and the entitlements it grants, as the vendor's licence server answers them.
    /// Nothing is granted until the server has answered with code 0 and a matching md5code.
    /// </summary>
    public class Auth
    {
        /// <summary>
        /// The vendor's secret, which its server mixes into md5code. This source does not hold it: a random one,
        /// new at each start, stands for it, so no answer matches and no server grants a licence here.
        /// </summary>
        private static readonly string secret = Guid.NewGuid().ToString("N");

        /// <summary>Feature or control id → the level the licence grants it.</summary>
        public static Dictionary<string, int> Auths = new Dictionary<string, int>();

        /// <summary>Ribbon ids the licence hides.</summary>
        public static List<string> Hide = new List<string>();

        public static string LingGanHome = string.Empty;

        public static string cookie = string.Empty;

        private static Dictionary<string, string> labels = new Dictionary<string, string>();

        /// <summary>
        /// Asks the licence server (its address is the setting API_SERVER/AUTH) for the licence of the
        /// user's token, or of s when given. Gives {ok, message}.
        /// </summary>
        public static object[] getAuth(string s = "")
        {
            var d = (long)(DateTime.Now.Date - new DateTime(2021, 8, 8)).TotalDays;
            var token = s == string.Empty ? Ini.Gets("user", "token", string.Empty, string.Empty, string.Empty) : s;
            var server = Ini.Gets("API_SERVER", "AUTH", "https://search.318." + Info.AppV + ".com/usercenter/v2/Auth.aspx", string.Empty, string.Empty);
            try
            {
                var request = (HttpWebRequest)WebRequest.Create(new Uri(server + "?v=" + d + "&u=" + WebUtility.UrlEncode(token)));
                request.UserAgent = Info.UserAgent;
                request.Timeout = 30000;
                JObject json;
                using (var response = request.GetResponse())
                using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
                    json = JObject.Parse(reader.ReadToEnd());
                if ((int)json["code"] != 0)
                    return new object[] { false, (string)json["mess"] ?? string.Empty };
                if (Md5(secret + d + token + Info.AppV + d) != ((string)json["md5code"] ?? string.Empty).ToUpperInvariant())
                    return new object[] { false, string.Empty };
                lock (Auths)
                {
                    Auths.Clear();
                    foreach (var p in (JObject)json["auths"] ?? new JObject())
                        Auths[p.Key] = (int)p.Value;
                    Hide.Clear();
                    Hide.AddRange(((JArray)json["hide"] ?? new JArray()).ToObject<List<string>>());
                    labels = ((JObject)json["labels"] ?? new JObject()).ToObject<Dictionary<string, string>>();
                    LingGanHome = (string)json["home"] ?? string.Empty;
                }
                return new object[] { true, (string)json["mess"] ?? string.Empty };
            }
            catch (Exception ex) when (ex is WebException || ex is IOException || ex is Newtonsoft.Json.JsonException || ex is InvalidCastException)
            {
                Log.Err(ex, false);
                return new object[] { false, string.Empty };
            }
        }

        /// <summary>The level granted to id, 0 when none; with notify the user is told of a refusal.</summary>
        public static int getAccess(string id, bool notify)
        {
            int level;
            lock (Auths)
                Auths.TryGetValue(id ?? string.Empty, out level);
            if (level == 0 && notify)
                CToast.Err("没有使用此功能的授权。");
            return level;
        }

        /// <summary>The label the licence gives a control, or its id where the licence names none.</summary>
        public static string GetLabel(string id)
        {
            string label;
            return labels.TryGetValue(id, out label) ? label : id;
        }

        private static string Md5(string source)
        {
            using (var md5 = MD5.Create())
            {
                var text = new StringBuilder();
                foreach (var b in md5.ComputeHash(Encoding.UTF8.GetBytes(source)))
                    text.Append(b.ToString("X2"));
                return text.ToString();
            }
        }
    }
}
