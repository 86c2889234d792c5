/*
 * Static helpers that send HTTP GET requests and turn the replies into plain values. Each method
 * builds a URL from a base address read with Ini.Gets (section API_SERVER, with a built-in
 * default), appends a URL-encoded query value, reads the response body and interprets it. GetCity
 * returns a district code from a JSON reply. GetFontCopyRight and GetWordSvg share the FONT base
 * address and an API header taken from configuration, and each keeps its own static dictionary so
 * that a name already answered is served without a new request.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Net;
using System.Text;

namespace JalneVel
{
    public class NetWork
    {
        /// <summary>
        /// 获取本机局域网IP
        /// </summary>
        public static string GetLocalNetworkIP()
        {
            // Returns the first address the resolver lists for this host, whatever its address
            // family; an empty list throws IndexOutOfRangeException.
            return Dns.GetHostByName(Dns.GetHostName()).AddressList[0].ToString();
        }

        /// <summary>
        /// 获取城市
        /// </summary>
        public static string GetCity(string Name)
        {
            // WebUtility.UrlEncode turns a space into '+', so the name "a b" is sent as
            // keywords=a+b; subdistrict=2 and showbiz=false are fixed.
            var link = Ini.Gets("API_SERVER", "DISTRICT", "https://restapi.amap.com/v3/config/district", string.Empty, string.Empty) + "?keywords=" + WebUtility.UrlEncode(Name) + "&subdistrict=2&showbiz=false&key=YOUR_AMAP_KEY";
            var hwr = (HttpWebRequest)WebRequest.Create(new Uri(link));
            hwr.Credentials = CredentialCache.DefaultCredentials;
            hwr.UserAgent = Info.UserAgent;
            hwr.ContentType = "application/x-www-form-urlencoded";
            hwr.Timeout = 30000;
            var webResponse = hwr.GetResponse();
            var contentEncoding = webResponse.Headers["Content-Encoding"];
            string body;
            // Only a gzip Content-Encoding is decompressed. Any other body is read by a
            // StreamReader that uses its default UTF-8 decoding with byte-order-mark detection.
            if (string.Equals(contentEncoding, "gzip", StringComparison.OrdinalIgnoreCase))
            {
                using (var gzipStream = new GZipStream(webResponse.GetResponseStream(), CompressionMode.Decompress))
                using (var streamReader = new StreamReader(gzipStream, Encoding.UTF8))
                {
                    body = streamReader.ReadToEnd();
                }
            }
            else
            {
                using (var streamReader = new StreamReader(webResponse.GetResponseStream()))
                {
                    body = streamReader.ReadToEnd();
                }
            }

            var jobject = (JObject)JsonConvert.DeserializeObject(body);
            string result;
            // Status "1" is the only reply treated as success. In that case the adcode of the
            // first district is returned; any other status gives null.
            if (jobject["status"].ToString() == "1")
            {
                result = jobject["districts"][0]["adcode"].ToString();
            }
            else
            {
                result = null;
            }

            return result;
        }

        /// <summary>
        /// Holds the text returned for each exact font name. An entry is added only after a body
        /// has been read, so a failed request is tried again on the next call.
        /// </summary>
        private static Dictionary<string, string> fontCopyRight = new Dictionary<string, string>();

        /// <summary>
        /// 获取字体的授权
        /// </summary>
        public static string GetFontCopyRight(string FontName)
        {
            string result;
            // An empty or null name returns empty text without a request.
            if (string.IsNullOrEmpty(FontName))
            {
                result = string.Empty;
            }
            else if (fontCopyRight.ContainsKey(FontName))
            {
                result = fontCopyRight[FontName];
            }
            else
            {
                var link = Ini.Gets("API_SERVER", "FONT", "https://font.example/api/", string.Empty, string.Empty) + "WebApiFontListMgr.ashx?Word=" + WebUtility.UrlEncode(FontName);
                var hwr = (HttpWebRequest)WebRequest.Create(new Uri(link));
                hwr.Credentials = CredentialCache.DefaultCredentials;
                hwr.UserAgent = Info.UserAgent;
                // The API header value is the configured text base64-decoded with the system
                // default code page. Invalid base64 throws FormatException before any request is
                // sent.
                var data = Encoding.Default.GetString(Convert.FromBase64String(Ini.Gets("API_SERVER", "API", string.Empty, string.Empty, string.Empty)));
                hwr.Headers.Add("API", data);
                hwr.Timeout = 30000;
                // GetResponse is outside the try, so a WebException raised here reaches the
                // caller; the catch below covers only reading the body.
                WebResponse webResponse = hwr.GetResponse();
                try
                {
                    string value;
                    var responseStream = webResponse.GetResponseStream();
                    using (var streamReader = new StreamReader(responseStream, Encoding.UTF8))
                    {
                        var text = streamReader.ReadToEnd();
                        // Two sentinel replies are replaced by fixed text, and the replaced text
                        // is what gets cached. Any other body is cached and returned unchanged.
                        if (text == "-1b")
                        {
                            value = "https://info.example/e/action/ShowInfo.php?classid=4&id=131";
                        }
                        else if (text == "nofont")
                        {
                            value = "暂无关于此字体的任何信息。请再试换一个字体名称查询。";
                        }
                        else
                        {
                            value = text;
                        }

                        fontCopyRight.Add(FontName, value);
                    }

                    responseStream.Close();
                    result = value;
                }
                catch (WebException)
                {
                    // This error message is returned but not cached, so a later call with the same
                    // name retries the request.
                    result = "连接字体服务器或读取数据时出现错误，也许是你的网络环境有问题。";
                }
                finally
                {
                    if (webResponse != null)
                    {
                        webResponse.Close();
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Holds the parsed JSON object for each exact word once a reply has been read. Because of
        /// this, repeated calls return the same JObject instance.
        /// </summary>
        private static Dictionary<string, JObject> getWordSvgDic = new Dictionary<string, JObject>();

        public static JObject GetWordSvg(string Word)
        {
            JObject result;
            // An empty or null word returns null without a request; results are cached per exact word.
            if (string.IsNullOrEmpty(Word))
            {
                result = null;
            }
            else if (getWordSvgDic.ContainsKey(Word))
            {
                result = getWordSvgDic[Word];
            }
            else
            {
                var link = Ini.Gets("API_SERVER", "FONT", "https://font.example/api/", string.Empty, string.Empty) + "WebApiWordSvg.ashx?Word=" + WebUtility.UrlEncode(Word);
                var hwr = (HttpWebRequest)WebRequest.Create(new Uri(link));
                hwr.Credentials = CredentialCache.DefaultCredentials;
                hwr.UserAgent = Info.UserAgent;
                var data = Encoding.Default.GetString(Convert.FromBase64String(Ini.Gets("API_SERVER", "API", string.Empty, string.Empty, string.Empty)));
                hwr.Headers.Add("API", data);
                hwr.Timeout = 30000;
                WebResponse webResponse = hwr.GetResponse();
                try
                {
                    using (var streamReader = new StreamReader(webResponse.GetResponseStream(), Encoding.UTF8))
                    {
                        var value = streamReader.ReadToEnd();
                        // The cast requires the body to be a JSON object. The parsed result is
                        // cached before it is returned.
                        var jobject = (JObject)JsonConvert.DeserializeObject(value);
                        getWordSvgDic.Add(Word, jobject);
                        result = jobject;
                    }
                }
                catch (WebException ex)
                {
                    // A read failure is logged and null is returned. Nothing is cached, so the
                    // next call for the same word sends a new request.
                    Log.Err(ex, true);
                    result = null;
                }
                finally
                {
                    if (webResponse != null)
                    {
                        webResponse.Close();
                    }
                }
            }

            return result;
        }
    }
}
