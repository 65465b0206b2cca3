/*
 * These tests check the file cache and the opening of documents against one WebServicesFixture,
 * which all tests in the class share. xUnit makes a new instance for each test, so each test gets
 * its own id prefix. Dispose then removes only that test's cache entries. A test adds a version to
 * the fixture's folder and reads it through Cache or Document. Several tests then overwrite the
 * server's copy, to show that the cached copy is kept until a new version number appears.
 * Opened.During takes the open call and a check that gets the path of the file that was opened.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using SytaZo.File.Document;
using Xunit;
using Cache = SytaZo.File.Cache;
using License = SytaZo.SystemFramework.Helper.License.License;

namespace SytaZo.Tests
{
    public class FileDocumentTests : IClassFixture<WebServicesFixture>, IDisposable
    {
        /// <summary>
        /// There is one server for the whole class, so file and version IDs must include id to stay
        /// apart between tests.
        /// </summary>
        readonly WebServicesFixture web;
        // Every ID of a test begins with this, so Dispose can remove what it left in the cache.
        readonly string id = "t" + Guid.NewGuid().ToString("N");

        public FileDocumentTests(WebServicesFixture web)
        {
            this.web = web;
        }

        public void Dispose()
        {
            CacheFolder.Clean(id);
        }

        /// <summary>
        /// Builds a minimal RTF document; Rtf("Form text") gives the ASCII bytes of {\rtf1 Form
        /// text}. Encoding.ASCII turns any non-ASCII character into '?'.
        /// </summary>
        static byte[] Rtf(string text)
        {
            return Encoding.ASCII.GetBytes(@"{\rtf1 " + text + "}");
        }

        static string Text(string pdf)
        {
            // Takes the path of an opened PDF, reads its bytes and returns its text, so checks can
            // look for words such as Draft.
            return Opened.Text(System.IO.File.ReadAllBytes(pdf));
        }

        [Fact]
        public void FormGetCachesTheFormEncryptedAndFetchesItAgainWhenTheVersionChanges()
        {
            string file = id + "f";
            web.AddForm(file, id + "v1", 1, "<Form><Info><Version>1</Version><Name>One</Name></Info></Form>");
            Assert.Equal("One", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);
            // The cached copy on disk must not hold the name as plain text, which shows that the
            // form is stored encrypted.
            Assert.DoesNotContain("One", System.IO.File.ReadAllText(CacheFolder.File(file + ".xml")));

            // Changes the server's copy of version 1 in place. FormGet still returns One because
            // the version number has not changed.
            System.IO.File.WriteAllText(Path.Combine(web.Folder, id + "v1.xml"), "<Form><Info><Version>1</Version><Name>Changed</Name></Info></Form>");
            Assert.Equal("One", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);

            // Version 2 makes FormGet fetch the form again, so the newer name comes back.
            web.AddForm(file, id + "v2", 2, "<Form><Info><Version>2</Version><Name>Two</Name></Info></Form>");
            Assert.Equal("Two", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);
        }

        [Fact]
        public void FormDocumentGetDecompressesAndCachesTheDocument()
        {
            web.AddForm(id + "f", id + "v1", 1, document: Rtf("Form text"));
            Assert.Equal(Rtf("Form text"), Cache.FormDocumentGet(id + "f"));

            // The server's document changes but the version stays the same, so the cached bytes
            // are returned.
            System.IO.File.WriteAllBytes(Path.Combine(web.Folder, id + "v1.doc"), Rtf("Changed"));
            Assert.Equal(Rtf("Form text"), Cache.FormDocumentGet(id + "f"));
        }

        [Fact]
        public void DraftAndFinalPDFsAreCachedUnderTheirOwnNames()
        {
            web.AddUserDocument(id + "u", id + "v1", 1, "Reviewed", Rtf("Letter text"));
            Assert.Equal(Rtf("Letter text"), Cache.UserDocumentGet(id + "v1"));

            // A Reviewed document asked for with the draft flag set comes back as a PDF that
            // contains Draft.
            Assert.Contains("Draft", Opened.Text(Cache.UserDocumentGetPDF(id + "v1", true)));
            string final = Opened.Text(Cache.UserDocumentGetPDF(id + "v1", false));
            Assert.Contains("Letter text", final);
            Assert.DoesNotContain("Draft", final);
            // Both PDFs must exist at the same time, as id+v1_Draft.pdf and id+v1.pdf, so one does
            // not replace the other.
            Assert.True(System.IO.File.Exists(CacheFolder.File(id + "v1_Draft.pdf")) && System.IO.File.Exists(CacheFolder.File(id + "v1.pdf")));
        }

        [Fact]
        public void OpenAsDocHandsATemplateToTheDesktop()
        {
            web.AddUserDocument(id + "u", id + "v1", 1, "Review", Rtf("Letter text"));
            // Opening as doc must hand over a path ending in .dot whose bytes equal the stored
            // RTF.
            Opened.During(() => new Document().Open(Document.doctypes.doc, id + "v1"), dot =>
            {
                Assert.EndsWith(".dot", dot);
                Assert.Equal(Rtf("Letter text"), System.IO.File.ReadAllBytes(dot));
            });
        }

        [Fact]
        public void OfflineAReviewedDocumentOpensAsADraftPDFAndAFinalOneWithout()
        {
            // License starts offline here, so this guard makes sure the offline path of Open is
            // the one being tested.
            Assert.False(License.isOnline);
            web.AddUserDocument(id + "r", id + "r1", 1, "Reviewed", Rtf("Reviewed text"));
            web.AddUserDocument(id + "f", id + "f1", 1, "Final", Rtf("Final text"));

            // The Reviewed version opens with Draft in it; the Final one opens with its own text
            // and no Draft.
            Opened.During(() => new Document().Open(Document.doctypes.pdf, id + "r1"), pdf => Assert.Contains("Draft", Text(pdf)));
            Opened.During(() => new Document().Open(Document.doctypes.pdf, id + "f1"), pdf =>
            {
                Assert.Contains("Final text", Text(pdf));
                Assert.DoesNotContain("Draft", Text(pdf));
            });
        }

        [Fact]
        public void OnlineTheServersPDFIsOpened()
        {
            web.AddUserDocument(id + "r", id + "r1", 1, "Reviewed", Rtf("Reviewed text"));
            // License.Level is static and shared by all tests. It is saved here and restored in
            // finally, even when an assert fails.
            License.Levels level = License.Level;
            License.Level = License.Levels.SytaZoDocServices;
            try
            {
                Opened.During(() => new Document().Open(Document.doctypes.pdf, id + "r1"), pdf =>
                {
                    Assert.Contains("Draft", Text(pdf));
                    // The opened file must match, byte for byte, the draft PDF from the cache,
                    // because the version's status is Reviewed.
                    Assert.Equal(Cache.UserDocumentGetPDF(id + "r1", true), System.IO.File.ReadAllBytes(pdf));
                });
            }
            finally
            {
                License.Level = level;
            }
        }

        [Fact]
        public void OpenOfAFormIDWritesTheDocumentToATemporaryDoc()
        {
            web.AddUserDocument(id + "u", id + "v1", 1, "Review", Rtf("Letter text"));
            // Takes a snapshot of the temp folder's .doc files first, so that Except leaves only
            // the one Open writes. Another process writing a .doc at the same moment would make
            // Single fail.
            string[] before = Directory.GetFiles(Path.GetTempPath(), "*.doc");

            new Document().Open(id + "v1");

            string written = Assert.Single(Directory.GetFiles(Path.GetTempPath(), "*.doc").Except(before));
            Assert.Equal(Rtf("Letter text"), System.IO.File.ReadAllBytes(written));
            // Deletes the written file so the temp folder holds no leftover from this test.
            System.IO.File.Delete(written);
        }
    }
}
