using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json.Linq;

namespace JalneVel
{
    public class OCR
    {
        /// <summary>
        /// Sends the invoice image or PDF to the invoice-recognition service (setting API_SERVER/OCR) and gives back
        /// the fields it read, under the header names of Excel.InvoicesAndKeySums.vb (金额, 税额, 日期, …). The service answers a
        /// JSON object of those names; a service that fails throws WebException.
        /// </summary>
        public static Dictionary<string, string> VatInvoice(string file, bool isPdf)
        {
            var link = Ini.Gets("API_SERVER", "OCR", "https://api.example/ocr/VatInvoice", string.Empty, string.Empty)
                + "?pdf=" + (isPdf ? "1" : "0") + "&name=" + WebUtility.UrlEncode(Path.GetFileName(file));
            using (var client = new WebClient())
            {
                client.Headers.Add(HttpRequestHeader.UserAgent, Info.UserAgent);
                var answer = client.UploadData(link, File.ReadAllBytes(file));
                return JObject.Parse(Encoding.UTF8.GetString(answer)).ToObject<Dictionary<string, string>>();
            }
        }
    }
}
