using System.Collections.Generic;

namespace Utils
{
    public static class Tools
    {
        /// <summary>The items as quoted SQL literals joined by commas, for an IN list.</summary>
        public static string UnionString(List<string> items)
        {
            List<string> quoted = new List<string>();
            foreach (string item in items)
                quoted.Add(Dal.CommonClass.T11.QuotedStr(item));
            return string.Join(",", quoted);
        }

        /// <summary>The value as an integer, or defaultValue when it is empty or not a whole number.</summary>
        public static int TryConvertToInt32(object value, int defaultValue)
        {
            int result;
            return int.TryParse(Dal.CommonClass.T11.AsstringF(value).Trim(), out result) ? result : defaultValue;
        }
    }
}
