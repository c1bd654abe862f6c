/*
 * Keeps in-memory display text tables that are filled from language XML roots and written back to
 * them. MessageManagement holds two static caches: one keyed by dictionary name, then item key,
 * and one with an extra type level. Each public accessor calls Load first. For every table name,
 * Load reads the matching root node, uses any non-empty stored text and otherwise keeps the
 * built-in value and writes it into the XML before saving. ShowMsgInfos is a flat cache of message
 * strings under the ShowMsgInfos root that also fills itself per key in GetInfo, and each Reload
 * clears a cache so the next Load reads the XML again.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Xml;

namespace ConfigManager
{
    public enum DictionaryType
    {
        Languages,
        DateFormat,
        Gender
    };

    public class MessageManagement
    {
        /// <summary>
        /// Dictionary name, then item key, then display text; the values that InitializeDic puts
        /// here act as defaults that Load replaces with text found in the XML.
        /// </summary>
        static Dictionary<string, Dictionary<string, string>> m_dic = new Dictionary<string, Dictionary<string, string>>();

        /// <summary>
        /// Same idea as m_dic with an extra level: dictionary name, then type name (matched to a
        /// Type child node's Name attribute), then item key.
        /// </summary>
        static Dictionary<string, Dictionary<string, Dictionary<string, string>>> mix_dic = new Dictionary<string, Dictionary<string, Dictionary<string, string>>>();

        //初始化仅仅依据Key显示字段的字典
        static void InitializeDic()
        {

        }

        //初始化依据类型和Key显示字段的字典
        static void InitializeMixDic()
        {

        }

        /// <summary>
        /// Fills each cache only while it is empty, so repeated calls are cheap once loaded; a
        /// cache still empty after initialization makes the work run again on the next call.
        /// Dictionaries whose root node is not found keep their default texts.
        /// </summary>
        public static void Load()
        {
            if (m_dic.Count == 0)
            {
                InitializeDic();
                foreach (var nameDic in m_dic)
                {
                    XmlNode xn = LanguageHelper.GetRootNode(nameDic.Key);
                    if (xn != null)
                    {
                        // Values are collected first and copied in after the loop, so the
                        // dictionary being enumerated is not written to during enumeration.
                        Dictionary<string, string> tempDisplyDic = new Dictionary<string, string>();
                        foreach (var v in nameDic.Value)
                        {
                            string languageStr = LanguageHelper.GetAddNodeValueByName(v.Key.ToString(), xn, false);
                            if (!string.IsNullOrEmpty(languageStr))
                            {
                                tempDisplyDic.Add(v.Key, languageStr);
                            }
                            else
                            {
                                // With no stored text the default is kept and added to the XML, so
                                // the key appears there; the file is saved once per dictionary
                                // after the loop.
                                tempDisplyDic.Add(v.Key, v.Value);
                                LanguageHelper.SetAddNodeValue(v.Key.ToString(), v.Value, xn, false);
                            }
                        }
                        LanguageHelper.Save();
                        foreach (var item in tempDisplyDic)
                        {
                            m_dic[nameDic.Key][item.Key] = item.Value;
                        }
                    }
                }
            }
            if (mix_dic.Count == 0)
            {
                InitializeMixDic();
                foreach (var nameDic in mix_dic)
                {
                    XmlNode xn = LanguageHelper.GetRootNode(nameDic.Key);
                    if (xn != null)
                    {
                        foreach (var dicTypes in nameDic.Value)
                        {
                            XmlNode typeRootNode = null;
                            foreach (XmlNode item in xn.ChildNodes)
                            {
                                // The loop does not stop at the first match, so if several Type
                                // nodes share a name the last one is used.
                                if (item.Name == "Type" && item.Attributes["Name"] != null && dicTypes.Key == item.Attributes["Name"].Value)
                                    typeRootNode = item;
                            }
                            // A missing type section is created so that new default entries can be
                            // written under it.
                            if (typeRootNode == null)
                                typeRootNode = LanguageHelper.CreateNode(xn, "Type", "Name", dicTypes.Key);

                            Dictionary<string, string> tempDisplyDic = new Dictionary<string, string>();
                            foreach (var v in dicTypes.Value)
                            {
                                string languageStr = LanguageHelper.GetAddNodeValueByName(v.Key, typeRootNode, false);
                                if (!string.IsNullOrEmpty(languageStr))
                                {
                                    tempDisplyDic.Add(v.Key, languageStr);
                                }
                                else
                                {
                                    tempDisplyDic.Add(v.Key, v.Value);
                                    LanguageHelper.SetAddNodeValue(v.Key, v.Value, typeRootNode, false);
                                }
                            }
                            foreach (var item in tempDisplyDic)
                            {
                                mix_dic[nameDic.Key][dicTypes.Key][item.Key] = item.Value;
                            }
                        }
                        // Saved once per root node, after all of its types have been processed.
                        LanguageHelper.Save();
                    }
                }
            }
        }

        /// <summary>
        /// Clearing both caches makes Load run initialization again and re-read every value from
        /// the XML.
        /// </summary>
        public static void Reload()
        {
            m_dic.Clear();
            mix_dic.Clear();
            Load();
        }

        /// <summary>
        /// Returns the live cache, so changes made by the caller affect all later lookups;
        /// GetDicByKey returns a copy instead.
        /// </summary>
        public static Dictionary<string, Dictionary<string, string>> GetDic()
        {
            Load();
            return m_dic;
        }

        public static Dictionary<string, Dictionary<string, Dictionary<string, string>>> GetMixDic()
        {
            Load();
            return mix_dic;
        }

        public static Dictionary<string, string> GetDicByKey(string key)
        {
            Load();
            if (m_dic.ContainsKey(key))
            {
                // A shallow copy, so the caller cannot alter the cached table; null when the name
                // is unknown.
                return new Dictionary<string, string>(m_dic[key]);
            }
            else
                return null;
        }

        public static Dictionary<string, Dictionary<string, string>> GetMixDicByKey(string key)
        {
            Load();
            if (mix_dic.ContainsKey(key))
            {
                // Both levels are copied, giving the caller an independent dictionary for each
                // type.
                Dictionary<string, Dictionary<string, string>> ret = new Dictionary<string, Dictionary<string, string>>();
                foreach (var item in mix_dic[key].Keys)
                {
                    ret.Add(item, new Dictionary<string, string>(mix_dic[key][item]));
                }
                return ret;
            }
            else
                return null;
        }

        /// <summary>
        /// Resolves one display text: for a hypothetical call GetInfo("Gender", "1") it returns
        /// m_dic["Gender"]["1"] when present. A null argument gives an empty string, and an unknown
        /// name or id gives readable fallback text that embeds the dictionary name and id.
        /// </summary>
        public static string GetInfo(string dicName, string id)
        {
            if (id == null || dicName == null) return string.Empty;
            Load();
            if (dicName != null && m_dic.ContainsKey(dicName))
                if (m_dic[dicName].ContainsKey(id))
                {
                    return m_dic[dicName][id];
                }
            // FunctionCode misses get a permission-specific message; with the default text and id
            // "42" the result is "Unknown Permission " plus two spaces plus "42".
            if (dicName == "FunctionCode")
                return ShowMsgInfos.GetInfo("UnknownPermission", "Unknown Permission ") + "  " + id;
            else
                return ShowMsgInfos.GetInfo("UnknownInfo", "Unknown Info ") + dicName + " " + id;
        }

        /// <summary>
        /// Integer ids are matched by their decimal text form, so table keys must be stored as such
        /// strings.
        /// </summary>
        public static string GetInfo(string dicName, int id)
        {
            return GetInfo(dicName, id.ToString());
        }

        /// <summary>
        /// Looks up the typed cache; a miss at the name, type or id level returns the same
        /// UnknownInfo fallback, which does not include the type.
        /// </summary>
        public static string GetInfo(string dicName, string type, string id)
        {
            if (id == null || dicName == null || type == null) return string.Empty;
            Load();
            if (dicName != null && mix_dic.ContainsKey(dicName))
            {
                if (mix_dic[dicName].ContainsKey(type))
                    if (mix_dic[dicName][type].ContainsKey(id))
                    {
                        return mix_dic[dicName][type][id];
                    }
            }
            return ShowMsgInfos.GetInfo("UnknownInfo", "Unknown Info ") + dicName + " " + id;
        }
    }

    public class ShowMsgInfos
    {
        /// <summary>
        /// Message key to text, filled one key at a time by GetInfo.
        /// </summary>
        static Dictionary<string, string> m_dic = new Dictionary<string, string>();

        /// <summary>
        /// Replaces cached values with non-empty XML text and writes missing ones to the XML,
        /// acting only while the cache is empty.
        /// </summary>
        public static void Load()
        {
            if (m_dic.Count == 0)
            {
                XmlNode xn = LanguageHelper.GetRootNode("ShowMsgInfos");
                if (xn != null)
                {
                    Dictionary<string, string> tempDisplyDic = new Dictionary<string, string>();
                    foreach (var v in m_dic)
                    {
                        string languageStr = LanguageHelper.GetAddNodeValueByName(v.Key.ToString(), xn, false);
                        if (!string.IsNullOrEmpty(languageStr))
                        {
                            tempDisplyDic.Add(v.Key, languageStr);
                        }
                        else
                        {
                            tempDisplyDic.Add(v.Key, v.Value);
                            LanguageHelper.SetAddNodeValue(v.Key.ToString(), v.Value, xn, false);
                        }
                    }
                    LanguageHelper.Save();
                    foreach (var item in tempDisplyDic)
                    {
                        m_dic[item.Key] = item.Value;
                    }
                }
            }
        }

        public static void Reload()
        {
            m_dic.Clear();
            Load();
        }

        /// <summary>
        /// Resolution order is cache, then the ShowMsgInfos XML node, then defalutValue, which is
        /// also cached and written to the XML. With neither, the key itself is returned and nothing
        /// is cached, so the XML is checked again on the next call.
        /// </summary>
        public static string GetInfo(string key, string defalutValue = null)
        {
            Load();
            if (m_dic.ContainsKey(key))
            {
                return m_dic[key];
            }
            else
            {
                XmlNode node = LanguageHelper.GetRootNode("ShowMsgInfos");
                if (node != null)
                {
                    string languageStr = LanguageHelper.GetAddNodeValueByName(key, node, false);
                    if (!string.IsNullOrEmpty(languageStr))
                    {
                        m_dic.Add(key, languageStr);
                        return languageStr;
                    }
                    else if (!string.IsNullOrEmpty(defalutValue))
                    {
                        m_dic.Add(key, defalutValue);
                        LanguageHelper.SetAddNodeValue(key, defalutValue, node, false);
                        LanguageHelper.Save();
                        return defalutValue;
                    }
                    else
                    {
                        return key;
                    }
                }
                else
                {
                    // Without the root node the default is returned as given, possibly null, and
                    // is not cached.
                    return defalutValue;
                }
            }
        }
    }
}
