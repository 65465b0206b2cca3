/*
 * These tests check three things: that Product keeps its built-in defaults when Load cannot reach
 * the service, that temp save names are new paths, and that File can be used as an XmlDocument.
 */
using System.IO;
using SytaZo.SystemFramework;
using Xunit;

namespace SytaZo.Tests
{
    public class SystemFrameworkTests
    {
        [Fact]
        public void ProductKeepsItsDefaultsWhenTheServiceCannotBeReached()
        {
            Product.Load("SytaZo");

            Assert.Equal("SytaZo", Product.Name);
            Assert.Equal("Unknown", Product.CurrentVersion);
            Assert.Equal("http://www.vendor.example/Flash/MyFirstForm.htm", Product.URLDemo);
            Assert.Equal("http://www.vendor.example//WelleZaShop.aspx", Product.URLBuyNow);
        }

        [Fact]
        public void TempSaveNamesAreNewPathsInTheTempFolder()
        {
            string a = FileManager.getTempSaveName(".pdf"), b = FileManager.getTempSaveName(".pdf");

            Assert.NotEqual(a, b);
            Assert.EndsWith(".pdf", a);
            // GetTempPath ends with a separator that GetDirectoryName drops. Trimming '/' makes
            // the two match where '/' is the separator.
            Assert.Equal(Path.GetFullPath(Path.GetTempPath()).TrimEnd('/'), Path.GetDirectoryName(a));
            // The name is only returned; no file is created at that path.
            Assert.False(System.IO.File.Exists(a));
        }

        [Fact]
        public void FileIsAnXmlDocument()
        {
            var file = new SytaZo.File.File();
            file.LoadXml("<Info><File Name=\"a\"/></Info>");
            Assert.Equal("a", file.SelectSingleNode("/Info/File/@Name").Value);
        }
    }
}
