/*
 * Tests the document caches, the version browser and the user pickers against a
 * WebServicesFixture. The tests fill that fixture's data folder through Add, AddForm and
 * AddUserDocument. Every file, version and user ID a test adds starts with its own id, which keeps
 * its rows apart from other tests' rows. Dispose then removes cache files with that prefix. Tests
 * run one at a time (parallelization is off for the assembly). Cache.CurrVersion, License.Level
 * and License.LibraryID are static, so tests that change them restore them in finally. Opened
 * captures what the program hands to the desktop's open command.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using SytaZo.DocumentServices;
using SytaZo.DocumentServices.Forms;
using SytaZo.DocumentServices.UserControls;
using Xunit;
using License = SytaZo.SystemFramework.Helper.License.License;

namespace SytaZo.Tests
{
    /// <summary>
    /// IClassFixture shares one fixture across the class. xUnit builds a new instance for each
    /// test, so id changes per test and Dispose runs after each one.
    /// </summary>
    public class DocumentServicesTests : IClassFixture<WebServicesFixture>, IDisposable
    {
        readonly WebServicesFixture web;
        // Every ID of a test begins with this, so Dispose can remove what it left in the cache.
        readonly string id = "t" + Guid.NewGuid().ToString("N");

        public DocumentServicesTests(WebServicesFixture web)
        {
            this.web = web;
        }

        public void Dispose()
        {
            // Removes only cache entries named with this test's prefix.
            CacheFolder.Clean(id);
        }

        static byte[] Bytes(string text)
        {
            return Encoding.ASCII.GetBytes(text);
        }

        [Fact]
        public void FormGetServesTheCachedFormWhileItsVersionIsCurrentAndCurrVersionIsTrue()
        {
            string file = id + "f";
            // The name holds a non-ASCII character. FormGet must return it intact, while the next
            // line checks that the cache's copy on disk does not hold it as plain text.
            web.AddForm(file, id + "v1", 1, "<Form><Info><Version>1</Version><Name>Oné</Name></Info></Form>");
            Assert.Equal("Oné", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);
            Assert.DoesNotContain("Oné", System.IO.File.ReadAllText(CacheFolder.File(file + ".xml")));

            // Rewrites version 1's XML in the data folder without adding a version. While
            // CurrVersion is true, FormGet keeps serving the cached copy; set to false, it reads
            // the changed one.
            System.IO.File.WriteAllText(Path.Combine(web.Folder, id + "v1.xml"), "<Form><Info><Version>1</Version><Name>Changed</Name></Info></Form>");
            Assert.Equal("Oné", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);
            Cache.CurrVersion = false;
            try
            {
                Assert.Equal("Changed", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);
            }
            finally
            {
                // Restored so later tests see the default of true.
                Cache.CurrVersion = true;
            }

            // A higher version makes FormGet return the new content even with CurrVersion true.
            web.AddForm(file, id + "v2", 2, "<Form><Info><Version>2</Version><Name>Two</Name></Info></Form>");
            Assert.Equal("Two", Cache.FormGet(file).Tables[0].Rows[0]["Name"]);
        }

        [Fact]
        public void FormDocumentGetAsksTheServerWithCurrVersionAndUserDocumentGetKeepsItsCopy()
        {
            // user is a version ID, the one passed to AddUserDocument, and UserDocumentGet is
            // called with it.
            string form = id + "f", user = id + "u1";
            web.AddForm(form, id + "v1", 1, document: Bytes("form one"));
            web.AddUserDocument(id + "u", user, 1, "Review", Bytes("user one"));
            // These first reads fill the cache.
            Assert.Equal(Bytes("form one"), Cache.FormDocumentGet(form, true));
            Assert.Equal(Bytes("user one"), Cache.UserDocumentGet(user));

            // Overwrites both documents directly in the data folder. false returns the cached form
            // bytes, true fetches the new ones, and the user document keeps its first copy.
            System.IO.File.WriteAllBytes(Path.Combine(web.Folder, id + "v1.doc"), Bytes("form two"));
            System.IO.File.WriteAllBytes(Path.Combine(web.Folder, user + ".doc"), Bytes("user two"));
            Assert.Equal(Bytes("form one"), Cache.FormDocumentGet(form, false));
            Assert.Equal(Bytes("form two"), Cache.FormDocumentGet(form, true));
            Assert.Equal(Bytes("user one"), Cache.UserDocumentGet(user));
        }

        [Fact]
        public void FileVersionsListsAUserFilesVersionsOpensTheChosenOneAndRefreshes()
        {
            string file = id + "u";
            web.AddUserDocument(file, id + "v1", 1, "Review", Bytes(@"{\rtf1 First text}"));
            web.AddUserDocument(file, id + "v2", 2, "Final", Bytes(@"{\rtf1 Second text}"));
            // The level is saved and raised for this test, then restored in finally.
            License.Levels level = License.Level;
            License.Level = License.Levels.SytaZoDocServices;
            try
            {
                using (var versions = new FileVersions())
                {
                    versions.InitForm(file, ucVersions.FileTypes.User);
                    DataGridView grid = ControlTree.Find<DataGridView>(versions);
                    // Version is an int column, so the cells hold boxed ints and are compared as
                    // object[].
                    Assert.Equal(new object[] { 1, 2 }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Version"].Value));
                    // Filling in a version is not offered for user files.
                    Assert.False(Command(versions, "Fill-In this Version").Available);

                    grid.CurrentCell = grid.Rows[1].Cells["Version"];
                    // Row 1 is version 2. The PDF handed to the open command is converted back to
                    // text, which must contain that version's words.
                    Opened.During(() => Command(versions, "Open as PDF").PerformClick(),
                        pdf => Assert.Contains("Second text", Opened.Text(System.IO.File.ReadAllBytes(pdf))));
                    // Open as Doc hands over a .dot file holding the stored bytes unchanged.
                    Opened.During(() => Command(versions, "Open as Doc").PerformClick(), dot =>
                    {
                        Assert.EndsWith(".dot", dot);
                        Assert.Equal(Bytes(@"{\rtf1 Second text}"), System.IO.File.ReadAllBytes(dot));
                    });

                    // A version without a document opens nothing.
                    web.AddUserDocument(file, id + "v3", 3, "Review", null);
                    // Refresh must list the new third version.
                    Command(versions, "Refresh").PerformClick();
                    Assert.Equal(3, grid.Rows.Count);
                    grid.CurrentCell = grid.Rows[2].Cells["Version"];
                    // Clicked without Opened.During; for a version with no document, the click
                    // only has to return.
                    Command(versions, "Open as PDF").PerformClick();
                }
            }
            finally
            {
                License.Level = level;
            }
        }

        [Fact]
        public void FileVersionsOfAFormHidesTheDocumentsAndATrialCannotOpenAsDoc()
        {
            // License.Level is left unchanged here, and with it Open as Doc is expected to be
            // disabled.
            web.AddForm(id + "f", id + "v1", 1);
            using (var versions = new FileVersions())
            {
                versions.InitForm(id + "f", ucVersions.FileTypes.Form);
                Assert.True(Command(versions, "Fill-In this Version").Available);
                // For forms, the PDF command is hidden and Fill-In is offered.
                Assert.False(Command(versions, "Open as PDF").Available);
                Assert.False(Command(versions, "Open as Doc").Enabled);
            }
        }

        static ToolStripItem Command(Control form, string text)
        {
            // The single ToolStrip on the first tab page, and its one item with exactly this text;
            // Single throws on none or several.
            return ControlTree.Find<TabControl>(form).TabPages[0].Controls.OfType<ToolStrip>().Single()
                .Items.Cast<ToolStripItem>().Single(i => i.Text == text);
        }

        [Fact]
        public void UserReviewersListsTheLibrarysReviewersAndReadsBackTheChosenOne()
        {
            // The values follow Store's USers column order: ID, LibraryID, Name, Email, Reviewer.
            // Users 1 and 3 are reviewers.
            web.Add("USers", id + "1", id, "Ann", "ann@example.org", true);
            web.Add("USers", id + "2", id, "Bob", "bob@example.org", false);
            web.Add("USers", id + "3", id, "Cy", "cy@example.org", true);
            using (var reviewers = new UserReviewers())
            {
                DialogResult result = DialogResult.None;
                DataGridView grid = ControlTree.Find<DataGridView>(reviewers);
                // ShowDialog is modal, so it runs inside Dialogs.Answer. fill selects grid row 1
                // before OK closes the dialog, and the assert below shows row 1 is the third user,
                // because non-reviewers are not listed.
                Dialogs.Answer(() => result = reviewers.ShowDialog(id), DialogResult.OK, f => grid.CurrentCell = grid.Rows[1].Cells["Name"]);
                Assert.Equal(DialogResult.OK, result);
                Assert.Equal(new[] { "Ann", "Cy" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Name"].Value));
                Assert.Equal(new[] { "cy@example.org", id + "3", "Cy" }, new[] { reviewers.ReviewerEmail, reviewers.ReviewerID, reviewers.ReviewerName });
            }
        }

        [Fact]
        public void UsersListsTheLibrarysUsersOrAFilesReviewersAndFollowsTheSelection()
        {
            web.Add("USers", id + "1", id, "Ann", "ann@example.org", true);
            web.Add("USers", id + "2", id, "Bob", "bob@example.org", false);
            // Links the file to user 2, who is not flagged as a reviewer.
            web.Add("FileReviewers", id + "f", id + "2");
            string library = License.LibraryID;
            // LoadUsers is expected to list the users of License.LibraryID, so it is pointed at
            // this test's id and restored in finally.
            License.LibraryID = id;
            try
            {
                using (var form = new Form())
                {
                    var users = new ucUsers();
                    form.Controls.Add(users);
                    form.Show();
                    int changes = 0;
                    users.ValueChanged += (s, e) => changes++;

                    users.LoadUsers();
                    // GetItemText gives each item's text as the combo box displays it.
                    Assert.Equal(new[] { "Ann", "Bob" }, users.cboUsers.Items.Cast<object>().Select(users.cboUsers.GetItemText));
                    users.cboUsers.SelectedIndex = 1;
                    Assert.Equal(new[] { "bob@example.org", id + "2", "Bob" }, new[] { users.Email, users.UserID, users.UserName });
                    // Only checks that the selection raised ValueChanged; the count itself is not
                    // fixed.
                    Assert.NotEqual(0, changes);

                    users.LoadReviewers(id + "f");
                    // The list follows FileReviewers rather than the Reviewer flag: only user 2
                    // appears.
                    Assert.Equal(new[] { "Bob" }, users.cboUsers.Items.Cast<object>().Select(users.cboUsers.GetItemText));
                    users.cboUsers.SelectedIndex = 0;
                    Assert.Equal(new[] { "bob@example.org", id + "2", "Bob" }, new[] { users.Email, users.UserID, users.UserName });
                }
            }
            finally
            {
                License.LibraryID = library;
            }
        }

        [Fact]
        public void VersionsOfAFormFileGiveTheSelectedVersionsID()
        {
            web.AddForm(id + "f", id + "v1", 1);
            web.AddForm(id + "f", id + "v2", 2);
            using (var form = new Form())
            {
                var versions = new ucVersions { FileType = ucVersions.FileTypes.Form };
                form.Controls.Add(versions);
                form.Show();
                // FileType is set before ID. Until an ID is set, SelectedFileID is "".
                Assert.Equal("", versions.SelectedFileID);

                versions.ID = id + "f";
                DataGridView grid = ControlTree.Find<DataGridView>(versions);
                grid.CurrentCell = grid.Rows[1].Cells["Version"];
                // Setting ID loads that file's versions, and the selected row gives its version's
                // ID.
                Assert.Equal(id + "v2", versions.SelectedFileID);
            }
        }
    }

    /// <summary>The Cache folder beside the program, where both caches keep their files.</summary>
    static class CacheFolder
    {
        public static string File(string name)
        {
            // Path.Combine with "" yields the Cache folder itself, which Clean uses.
            return Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Cache", name);
        }

        /// <summary>
        /// Deletes files that start with the prefix. The folder is removed only if nothing else is
        /// left in it, so other cache entries stay.
        /// </summary>
        public static void Clean(string prefix)
        {
            string folder = File("");
            if (!Directory.Exists(folder))
                return;
            foreach (string file in Directory.GetFiles(folder, prefix + "*"))
                System.IO.File.Delete(file);
            if (Directory.GetFileSystemEntries(folder).Length == 0)
                Directory.Delete(folder);
        }
    }

    /// <summary>
    /// What the desktop's "open with" stand-in (stubs/desktop/xdg-open, on PATH under test.sh) is
    /// handed: check is given its copy of the one file that action opens.
    /// </summary>
    static class Opened
    {
        public static void During(Action action, Action<string> check)
        {
            // A fresh folder for each call. SYTAZO_OPENED points there only while the action runs,
            // and the previous value is restored afterwards.
            string folder = Path.Combine(Path.GetTempPath(), "opened-" + Guid.NewGuid().ToString("N"));
            string saved = Environment.GetEnvironmentVariable("SYTAZO_OPENED");
            Environment.SetEnvironmentVariable("SYTAZO_OPENED", folder);
            try
            {
                action();
                string log = Path.Combine(folder, "opened.log");
                // Polls up to 200 times at 50 ms, so it waits at most about 10 s for the log. If
                // the log never appears, ReadAllText throws.
                for (int i = 0; i < 200 && !System.IO.File.Exists(log); i++)
                    Thread.Sleep(50);
                // The log line is split on tab and newline, and field 1 is the opened path. check
                // receives the copy in the folder named "1-" plus that file name; the original is
                // deleted afterwards.
                string path = System.IO.File.ReadAllText(log).Split('\t', '\n')[1];
                check(Path.Combine(folder, "1-" + Path.GetFileName(path)));
                System.IO.File.Delete(path);
            }
            finally
            {
                Environment.SetEnvironmentVariable("SYTAZO_OPENED", saved);
                if (Directory.Exists(folder))
                    Directory.Delete(folder, true);
            }
        }

        /// <summary>A PDF's text, as pdftotext reads it.</summary>
        public static string Text(byte[] pdf)
        {
            // "- -" makes pdftotext read the PDF from standard input and write text to standard
            // output. Input is closed before reading so it sees the end of the PDF.
            var info = new ProcessStartInfo("pdftotext", "- -") { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true };
            using (Process process = Process.Start(info))
            {
                process.StandardInput.BaseStream.Write(pdf, 0, pdf.Length);
                process.StandardInput.Close();
                return process.StandardOutput.ReadToEnd();
            }
        }
    }
}
