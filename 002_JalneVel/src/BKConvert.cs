using System.Collections.Generic;

namespace JalneVel
{
    public class BKConvert
    {
        /// <summary>A new dictionary from each value to its key; where values repeat, the last key wins.</summary>
        public static Dictionary<string, string> DictionaryK2V(Dictionary<string, string> source)
        {
            var result = new Dictionary<string, string>();
            foreach (var pair in source)
                result[pair.Value] = pair.Key;
            return result;
        }
    }
}
