using System;

namespace Dal
{
    /// <summary>
    /// 为string类型创建一个IndexOfEx扩展方法，原IndexOf方法为System.String提供的
    /// </summary>
    static class StringExtension
    {
        /// <summary>
        /// 获取匹配的第一个索引位置，如果没有返回-1
        /// </summary>
        /// <param name="str">String扩展对象自身</param>
        /// <param name="value">要查找的子字符串</param>
        /// <param name="startIndex">开始匹配的索引位置</param>
        /// <param name="stringComparison">字符串匹配方式 枚举值，默认为不区分大小写的匹配：StringComparison.OrdinalIgnoreCase</param>
        /// <returns>子字符串第一个在当前字符串中出现的索引。如果没有匹配上，那么返回-1.</returns>
        public static int IndexOfEx(this string str, string value, int startIndex = 0, System.StringComparison stringComparison = System.StringComparison.OrdinalIgnoreCase)
        {
            // Throws the standard IndexOf exceptions, for example when startIndex is beyond the
            // string length. By default the comparison ignores case, unlike String.IndexOf.
            return str.IndexOf(value, startIndex, stringComparison);
        }
    }
}
