using System.Collections;
using System.IO;
using System.Xml;
using Xunit;

namespace com.pelvitia.mc.s1.cl.Tests
{
    /// <summary>
    /// The application document lists every attachment name of the structure file, each with a
    /// reference to its file's name, or an empty reference where the list holds no file.
    /// </summary>
    public class ApplicationDataTests
    {
        [Fact]
        public void NameWithoutAFileGetsAnEmptyReference()
        {
            string structure = Path.GetTempFileName();
            File.WriteAllText(structure, "<構成管理情報><申請書><申請書情報><添付書類名>"
                + "<添付書類名1>計画書</添付書類名1><添付書類名2>明細</添付書類名2><添付書類名3>写し</添付書類名3>"
                + "</添付書類名></申請書情報></申請書></構成管理情報>");
            Hashtable files = new Hashtable { { "ファイル1", "/work/plan.pdf" }, { "ファイル2", "/work/list.pdf" } };
            try
            {
                XmlDocument doc = new S1CLOAApplicationData().buildApplication("001", "123", "01", "様式", structure, files);

                XmlNode info = doc.SelectSingleNode("/構成管理情報/構成管理/添付書類属性情報");
                Assert.Equal("list.pdf", info.SelectSingleNode("添付書類参照情報2").InnerText);
                Assert.Equal("写し", info.SelectSingleNode("添付書類名称3").InnerText);
                Assert.Equal("", info.SelectSingleNode("添付書類参照情報3").InnerText);
            }
            finally
            {
                File.Delete(structure);
            }
        }
    }
}
