/*
 * Checks the ConfigManager settings layer against real files placed beside the test executable.
 * The AppSite tests write AppSite.Xml and construct a new AppSite, after which AppSite.Instance
 * reflects that file. They then change Language, call Save and construct again to see whether the
 * value was kept. A missing file yields an empty language, and Save then creates the entry. The
 * LanguageHelper test writes a language file under Languages and sets LanguageHelper.Lang before
 * calling Load. It checks form-control lookups and ShowMsgInfos.GetInfo, including default texts
 * being written back into the file.
 */
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ConfigManager;
using Xunit;

namespace ConfigManager.Tests
{
    // The programs keep AppSite.Xml and Languages\ beside the executable; build.sh runs the
    // xunit console from the test's own folder, so that folder is the executable's here.
    public class AppSiteTests
    {
        static string SitePath { get { return Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "AppSite.Xml"); } }

        [Fact]
        public void LanguageIsReadFromAppSiteXmlAndSavedBack()
        {
            // The stored language has surrounding spaces and upper-case letters; the assertion
            // below expects it trimmed and lower-cased. Each child of the element named after that
            // language becomes a code_name pair, in document order.
            File.WriteAllText(SitePath, "<?xml version=\"1.0\" encoding=\"utf-8\"?><root><add name=\"Language\" value=\" en-US \"/>" +
                "<en-us><add name=\"zh\" value=\"Chinese\"/><add name=\"en\" value=\"English\"/></en-us></root>");
            new AppSite();
            Assert.Equal("en-us", AppSite.Instance.Language);
            Assert.Equal(new[] { "zh_Chinese", "en_English" }, AppSite.Instance.Languages.ToArray());

            AppSite.Instance.Language = "ar-SA";
            AppSite.Instance.Save();
            new AppSite();
            // The reload gives "ar-sa" although "ar-SA" was set, so the lower-casing also applies
            // to a value that Save wrote.
            Assert.Equal("ar-sa", AppSite.Instance.Language);
        }

        [Fact]
        public void MissingFileGivesEmptyLanguageAndSaveCreatesTheEntry()
        {
            // The file is deleted first so that this test does not depend on what the other test
            // left behind; File.Delete does nothing when the file is absent.
            File.Delete(SitePath);
            new AppSite();
            Assert.Equal("", AppSite.Instance.Language);
            AppSite.Instance.Language = "en-US";
            AppSite.Instance.Save();
            var doc = new XmlDocument();
            doc.Load(SitePath);
            // The file keeps the case exactly as it was set. Only the Language property
            // lower-cases the value on read.
            Assert.Equal("en-US", doc.SelectSingleNode("/root/add[@name='Language']/@value").Value);
        }
    }

    public class LanguageHelperTests
    {
        [Fact]
        public void LoadsLanguageFileAndGetInfoAddsMissingKey()
        {
            // The language file is looked up as language_<Lang>.xml in a Languages folder beside
            // the executable.
            string dir = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Languages");
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "language_en-US.xml");
            File.WriteAllText(file, "<?xml version=\"1.0\" encoding=\"utf-8\"?><Resource LanType='English (United States)'>" +
                "<VerXml><data value=\"1.0.0.0\"/></VerXml><Form><Name>UCTimeZone</Name><Controls><Control name=\"lblName\" text=\"Time zone name\"/></Controls></Form>" +
                "<ShowMsgInfos><Add name=\"SaveOk\" value=\"Saved.\"/></ShowMsgInfos></Resource>");
            LanguageHelper.Lang = "en-US";
            LanguageHelper.Load();

            // Control names are looked up in lower case: "lblName" in the file is found as
            // "lblname".
            Assert.Equal("Time zone name", LanguageHelper.ReadResource("UCTimeZone")["lblname"]);
            Assert.Equal("Saved.", ShowMsgInfos.GetInfo("SaveOk", "ignored"));
            // A key absent from ShowMsgInfos returns the given default. As checked below, it is
            // also appended to the file with that default as its value.
            Assert.Equal("Start must be before end", ShowMsgInfos.GetInfo("TimeOrder", "Start must be before end"));
            // With no default the key itself comes back, and nothing is written to the file.
            Assert.Equal("NoSuchKey", ShowMsgInfos.GetInfo("NoSuchKey"));

            var doc = new XmlDocument();
            doc.Load(file);
            Assert.Equal("Start must be before end", doc.SelectSingleNode("/Resource/ShowMsgInfos/Add[@name='TimeOrder']/@value").Value);
            Assert.Null(doc.SelectSingleNode("/Resource/ShowMsgInfos/Add[@name='NoSuchKey']"));
        }
    }
}
