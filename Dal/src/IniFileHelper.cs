using MSlLib.MSlLib.Ini;

namespace Dal
{
    /// <summary>One ini file, read and written by section and key (language and option files).</summary>
    public class Ini
    {
        private readonly IniFile file;

        public Ini(string path)
        {
            file = new IniFile(path);
        }

        /// <summary>The value, or "" when the key is missing.</summary>
        public string Read(string section, string key)
        {
            return file.IniReadValue(section, key);
        }

        public void Write(string section, string key, string value)
        {
            file.IniWriteValue(section, key, value);
        }
    }

    public static class IniFileHelper
    {
        public static string ReadValue(string section, string key, string path, string defaultValue)
        {
            return new IniFile(path).IniReadValue(section, key, defaultValue);
        }

        public static void WriteValue(string section, string key, string value, string path)
        {
            new IniFile(path).IniWriteValue(section, key, value);
        }
    }
}
