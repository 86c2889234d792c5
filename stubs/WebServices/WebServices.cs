// Stand-in for the web services that JalneVel calls and that can't be reached here:
//   /v3/config/district          the district-code API of NetWork.GetCity (setting API_SERVER/DISTRICT),
//   /api/WebApiFontListMgr.ashx  the vendor's font notes of NetWork.GetFontCopyRight (setting API_SERVER/FONT),
//   /api/WebApiWordSvg.ashx      the vendor's word SVG of NetWork.GetWordSvg (setting API_SERVER/FONT),
//   /ocr/VatInvoice              the invoice-recognition service of OCR.VatInvoice (setting API_SERVER/OCR),
//   /upload/thumb                the vendor's document upload of the add-in's UploadDoc (setting API_SERVER/UPLOAD),
//   /translate                   the translation service of the add-in's BKTranslate (setting API_SERVER/TRANSLATE).
// It looks up the small tables below. Having no recognition, the invoice service reads only what the file
// name says: an amount written as 金额(98765.00). An upload is stored in a folder of its own under
// <temp>/WebServices/uploads: its files as sent and its other fields in fields.json. The translation service
// translates word by word from a small table and leaves every other character as it is.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Newtonsoft.Json.Linq;

namespace WebServices
{
    public class Server
    {
        // adcode, name
        private static readonly string[][] districts = new[]
        {
            "110000,北京市", "110100,北京城区", "110101,东城区", "110105,朝阳区",
            "310000,上海市", "310100,上海城区", "310101,黄浦区",
            "330000,浙江省", "330100,杭州市", "330102,上城区", "330106,西湖区",
            "440000,广东省", "440100,广州市", "440106,天河区", "440300,深圳市", "440305,南山区",
        }.Select(line => line.Split(',')).ToArray();

        // "-1b" marks a commercial font whose terms are on the vendor's info page.
        private static readonly Dictionary<string, string> fontNotes = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "思源黑体", "开源字体（SIL Open Font License 1.1），可免费商用。" },
            { "站酷快乐体", "站酷免费字体，可免费商用，请注明来源。" },
            { "微软雅黑", "-1b" },
            { "方正兰亭黑", "-1b" },
        };

        private static readonly Dictionary<string, string> glyphs = new Dictionary<string, string>
        {
            { "一", "<svg xmlns=\"http://www.w3.org/2000/svg\" viewBox=\"0 0 100 100\"><path d=\"M10 50H90\" stroke=\"#000\" stroke-width=\"8\"/></svg>" },
            { "二", "<svg xmlns=\"http://www.w3.org/2000/svg\" viewBox=\"0 0 100 100\"><path d=\"M20 35H80M10 70H90\" stroke=\"#000\" stroke-width=\"8\"/></svg>" },
            { "十", "<svg xmlns=\"http://www.w3.org/2000/svg\" viewBox=\"0 0 100 100\"><path d=\"M10 45H90M50 10V95\" stroke=\"#000\" stroke-width=\"8\"/></svg>" },
        };

        // The languages as the add-in's translation window names them, and the words the service knows in each.
        private static readonly string[] languages = { "中文", "英文", "日语" };
        private static readonly string[][] words = new[]
        {
            "你好,hello,こんにちは", "世界,world,世界", "今天,today,今日", "天气,weather,天気", "很,very,とても", "好,good,良い",
            "这,this,これ", "是,is,です", "一个,a,一つの", "测试,test,テスト", "文档,document,文書", "翻译,translation,翻訳",
        }.Select(line => line.Split(',')).ToArray();

        private readonly HttpListener listener = new HttpListener();

        /// <summary>Listens on http://127.0.0.1:port/ while the process runs.</summary>
        public Server(int port)
        {
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            listener.BeginGetContext(Answer, null);
        }

        private void Answer(IAsyncResult result)
        {
            HttpListenerContext context;
            try
            {
                context = listener.EndGetContext(result);
                listener.BeginGetContext(Answer, null);
            }
            catch (Exception ex) when (ex is HttpListenerException || ex is ObjectDisposedException)
            {
                return;
            }
            var query = context.Request.QueryString;
            string body;
            switch (context.Request.Url.AbsolutePath)
            {
                case "/v3/config/district":
                    body = District(query["keywords"] ?? string.Empty).ToString();
                    break;
                case "/api/WebApiFontListMgr.ashx":
                    body = fontNotes.TryGetValue((query["Word"] ?? string.Empty).Trim(), out body) ? body : "nofont";
                    break;
                case "/api/WebApiWordSvg.ashx":
                    body = new JObject((query["Word"] ?? string.Empty).Select(c => c.ToString()).Distinct()
                        .Where(glyphs.ContainsKey).Select(c => new JProperty(c, glyphs[c]))).ToString();
                    break;
                case "/ocr/VatInvoice":
                    var amount = Regex.Match(query["name"] ?? string.Empty, @"金额[(（]\s*([\d,]+(?:\.\d+)?)\s*[)）]");
                    body = (amount.Success ? new JObject(new JProperty("金额", amount.Groups[1].Value.Replace(",", string.Empty))) : new JObject()).ToString();
                    break;
                case "/upload/thumb":
                    body = Upload(context.Request).ToString();
                    break;
                case "/translate":
                    body = Translate(query["q"] ?? string.Empty, query["from"], query["to"]).ToString();
                    break;
                default:
                    context.Response.StatusCode = 404;
                    body = "Not found";
                    break;
            }
            var bytes = Encoding.UTF8.GetBytes(body);
            context.Response.ContentType = (body.StartsWith("{") ? "application/json" : "text/plain") + "; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        /// <summary>Stores the parts of a multipart form; answers code 1 and a message naming its title.</summary>
        private static JObject Upload(HttpListenerRequest request)
        {
            byte[] data;
            using (var memory = new MemoryStream())
            {
                request.InputStream.CopyTo(memory);
                data = memory.ToArray();
            }
            var boundary = Encoding.ASCII.GetBytes("--" + Regex.Match(request.ContentType ?? string.Empty, "boundary=\"?([^\";]+)").Groups[1].Value);
            var folder = Path.Combine(Path.GetTempPath(), "WebServices", "uploads", DateTime.Now.ToString("yyyyMMddHHmmssfffffff"));
            Directory.CreateDirectory(folder);
            var fields = new JObject();
            for (var start = IndexOf(data, boundary, 0); start >= 0;)
            {
                var next = IndexOf(data, boundary, start + boundary.Length);
                var head = IndexOf(data, Encoding.ASCII.GetBytes("\r\n\r\n"), start);
                if (next < 0 || head < 0 || head > next)
                    break;
                var headers = Encoding.UTF8.GetString(data, start, head - start);
                var content = data.Skip(head + 4).Take(next - 2 - (head + 4)).ToArray();
                var name = Regex.Match(headers, "name=\"?([^\";\r]+)").Groups[1].Value;
                var file = Regex.Match(headers, "filename=\"?([^\";\r]+)");
                if (file.Success)
                {
                    File.WriteAllBytes(Path.Combine(folder, Path.GetFileName(file.Groups[1].Value)), content);
                    fields[name] = file.Groups[1].Value;
                }
                else
                {
                    fields[name] = Encoding.UTF8.GetString(content);
                }
                start = next;
            }
            File.WriteAllText(Path.Combine(folder, "fields.json"), fields.ToString(), Encoding.UTF8);
            return new JObject(new JProperty("code", 1), new JProperty("msg", "《" + (string)fields["Title"] + "》已上传"));
        }

        /// <summary>text in language to, each word of the table in language from replaced; an error for a language the table lacks.</summary>
        private static JObject Translate(string text, string from, string to)
        {
            int source = Array.IndexOf(languages, from), target = Array.IndexOf(languages, to);
            if (source < 0 || target < 0)
                return new JObject(new JProperty("error_code", "58001"), new JProperty("error_msg", "UNSUPPORTED_LANGUAGE"));
            Func<int, bool> latinAt = i => i >= 0 && i < text.Length && text[i] < 128 && char.IsLetter(text[i]);
            var result = new StringBuilder();
            for (var i = 0; i < text.Length;)
            {
                // The longest word found here; a Latin word only as a whole word.
                var word = words.Where(w => string.Compare(text, i, w[source], 0, w[source].Length, StringComparison.OrdinalIgnoreCase) == 0
                    && (w[source][0] >= 128 || !latinAt(i - 1) && !latinAt(i + w[source].Length))).OrderByDescending(w => w[source].Length).FirstOrDefault();
                if (word == null)
                {
                    result.Append(text[i++]);
                    continue;
                }
                if (word[target][0] < 128 && result.Length > 0 && char.IsLetterOrDigit(result[result.Length - 1]))
                    result.Append(' ');
                result.Append(word[target]);
                i += word[source].Length;
            }
            return new JObject(new JProperty("trans_result", new JArray(new JObject(new JProperty("dst", result.ToString())))));
        }

        private static int IndexOf(byte[] data, byte[] part, int from)
        {
            for (var i = from; i <= data.Length - part.Length; i++)
            {
                var j = 0;
                while (j < part.Length && data[i + j] == part[j])
                    j++;
                if (j == part.Length)
                    return i;
            }
            return -1;
        }

        /// <summary>The adcodes of the districts whose name begins with keywords; status 0 when there is none.</summary>
        private static JObject District(string keywords)
        {
            var found = districts.Where(d => keywords.Length > 0 && d[1].StartsWith(keywords)).ToList();
            if (found.Count == 0)
                return new JObject(new JProperty("status", "0"));
            return new JObject(new JProperty("status", "1"),
                new JProperty("districts", new JArray(found.Select(d => new JObject(new JProperty("adcode", d[0]))))));
        }

        public static void Main(string[] args)
        {
            var port = args.Length > 0 ? int.Parse(args[0]) : 8319;
            new Server(port);
            Console.WriteLine("Web services stand-in at http://127.0.0.1:" + port + "/ (Ctrl+C ends it).");
            System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
        }
    }
}
