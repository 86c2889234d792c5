namespace JalneVel
{
    public class WebView2Helper
    {
        /// <summary>The base address that relative page addresses are put after (setting API_SERVER/HOST), ending with "/".</summary>
        public static string host
        {
            get { return Ini.Gets("API_SERVER", "HOST", "https://search.318." + Info.AppV + ".com/", string.Empty, string.Empty); }
        }
    }
}
