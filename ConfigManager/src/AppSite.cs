/*
 * Keeps a small XML settings document next to the executable and writes it back only when Save is
 * called. The constructor loads the file or builds a default document, and Instance hands out that
 * shared object. Flat settings are top-level elements whose first two attributes hold a name and a
 * value. The Language setting names a top-level section, and Languages turns that section's
 * children into "first_second" strings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.IO;


namespace ConfigManager
{
    public class AppSite
    {
        /// <summary>
        /// In-memory settings document; every read and write goes through it, and it is non-null
        /// once Load has run.
        /// </summary>
        private XmlDocument _doc = null;
        /// <summary>
        /// Path chosen by Load and reused by Save.
        /// </summary>
        private string _filePath = "";

        private static AppSite _instance = null;     
        //"Singleton模式";
        public static AppSite Instance
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new AppSite();
                }
                return _instance;
            }
        }

        #region  初始化加载
        /// <summary>
        /// Any new AppSite replaces the shared instance, and its Load call fills the document
        /// before the object is used.
        /// </summary>
        public AppSite()
        {
            _instance = this;
            Load();
        }

        //加载
        public void Load()
        {
            // A document already in memory is kept, so a second Load call does not reread the
            // file.
            if (_doc != null) return;
            _doc = new XmlDocument();
            _filePath = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\AppSite.Xml";
            if (File.Exists(_filePath))
            {
                _doc.Load(_filePath);
            }
            else
            {
                // With no file, a default root holding one empty SystemName entry is built in
                // memory only and reaches disk on the first Save.
                string df = "<?xml version=\"1.0\" encoding=\"utf-8\"?><root>";              
                df += "<add name=\"SystemName\" value=\"\"/>";                
                df += "</root>";
                _doc.LoadXml(df);
            }            
        }
        #endregion

        ////通过节点名称获取节点值
        public List<string> GetNodeListValueByName(string rootName)
        {
            XmlElement root = _doc.DocumentElement;       ///针对bconfig根节点
            List<string> languages = new List<string>();
            if (root != null)
            {
                XmlNodeList languageNode = root.ChildNodes;
                if (languageNode != null && languageNode.Count > 0)       ////针对bconfig下元素
                {
                    for (int i = 0; i < languageNode.Count; i++)          ////针对第一级节点
                    {
                        // Tag names compare case-insensitively, and every matching top-level
                        // element adds its children, so repeated sections accumulate into one
                        // list.
                        if (languageNode[i] == null || languageNode[i].Name.ToLower() != rootName.ToLower()) continue;      ///为了兼容module元素不停的addmodule，名字相同，下一级相同的名字
                        XmlNode nd = root.ChildNodes[i];              ////得到节点子元素节点
                        XmlNodeList moduleChildNodes = nd.ChildNodes;
                        for (int j = 0; j < moduleChildNodes.Count; j++)
                        {
                            // Attributes are taken by position: only children with exactly two
                            // attributes count, e.g. <add name="Title" value="Main"/> yields
                            // "Title_Main".
                            if (moduleChildNodes[j].Attributes == null || moduleChildNodes[j].Attributes.Count!=2) continue;
                            string value = moduleChildNodes[j].Attributes[0].Value + "_" + moduleChildNodes[j].Attributes[1].Value;
                            languages.Add(value);
                        }
                    }
                    return languages;
                }
            }
            return languages;
        }
        ////通过节点名称获取节点值
        public string GetNodeValueByName(string nodeName)
        {
            XmlElement root = _doc.DocumentElement;       ///针对bconfig根节点
            if (root == null) return string.Empty;
            XmlNodeList rootNodeList = root.ChildNodes;
            if (rootNodeList == null || rootNodeList.Count == 0) return string.Empty;

            for (int i = 0; i < rootNodeList.Count; i++)
            {
                // An element matches when it has exactly two attributes and its first attribute's
                // value equals nodeName ignoring case; the first match wins.
                if (rootNodeList[i].Attributes != null && rootNodeList[i].Attributes.Count == 2 && rootNodeList[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                {
                    return rootNodeList[i].Attributes[1].Value;
                }
            }

            // A missing entry and an entry with an empty value both come back as an empty string.
            return string.Empty;
        }

        /// <summary>
        /// 设置节点对应的值
        /// </summary>
        /// <param name="nodeName">节点名称</param>
        /// <param name="nodeValue">节点值</param>
        public void SetNodeValue(string nodeName, string nodeValue)
        {
            XmlElement root = _doc.DocumentElement;

            if (root != null)
            {
                XmlNodeList rootNodeList = root.ChildNodes;
                bool findFlag = false;
                if (rootNodeList != null && rootNodeList.Count != 0)
                {
                    for (int i = 0; i < rootNodeList.Count; i++)
                    {
                        // Same matching rule as GetNodeValueByName, so a value written here is
                        // what that method reads back.
                        if (rootNodeList[i].Attributes != null && rootNodeList[i].Attributes.Count == 2 && rootNodeList[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            rootNodeList[i].Attributes[1].Value = nodeValue;
                            findFlag = true;
                            break;
                        }
                    }
                }

                // With no match, a new <add name=... value=...> element is appended to the root;
                // changes stay in memory until Save.
                if (!findFlag)
                {
                    XmlNode eleNode = _doc.CreateNode(XmlNodeType.Element, "add", "");
                    XmlAttribute att = _doc.CreateAttribute("name");
                    att.Value = nodeName;
                    eleNode.Attributes.Append(att);
                    att = _doc.CreateAttribute("value");
                    att.Value = nodeValue;
                    eleNode.Attributes.Append(att);
                    root.AppendChild(eleNode);
                }
            }
        }

        public void Save()
        {
            // Writes the whole in-memory document over the file.
            _doc.Save(_filePath);
        }


        public List<string> Languages
        {
            // The current Language value names the section, e.g. Language "EN" lists the children
            // of the top-level <en> element.
            get { return GetNodeListValueByName(Language); }            
        }

        public string Language
        {
            get
            {
                // Reads are trimmed and lowercased while the setter stores the raw string, so " EN
                // " saved is read back as "en".
                return GetNodeValueByName("Language").Trim().ToLower();
            }
            set //语言,<g>为全局语言
            {
                SetNodeValue("Language", value); //记录设置的语言
            }
        }

                       
    }
}
