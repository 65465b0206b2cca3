/*
 * Each test gets a fresh WebServicesFixture, made by the field initializer, with three users in
 * two libraries; Dispose stops it. The tests drive the Library wrapper and the FileReviewer and
 * Permissions controls. For the controls, they then read server.Data to see what was stored. The
 * static License.LibraryID is saved when the instance is built and put back in Dispose.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Janus.Windows.GridEX;
using SytaZo.Library.UserControls;
using SytaZo.SystemFramework.Helper.License;
using Xunit;

namespace SytaZo.Tests
{
    public class LibraryTests : IDisposable
    {
        readonly WebServicesFixture server = new WebServicesFixture();
        readonly string savedLibraryID = License.LibraryID;

        public LibraryTests()
        {
            // The third user belongs to lib2, so it must not be listed for lib1.
            server.Add("USers", "u1", "lib1", "Ann", "ann@example.org", true);
            server.Add("USers", "u2", "lib1", "Bob", "bob@example.org", true);
            server.Add("USers", "u3", "lib2", "Cy", "cy@example.org", false);
        }

        public void Dispose()
        {
            License.LibraryID = savedLibraryID;
            server.Dispose();
        }

        [Fact]
        public void WrapperCallsReachTheServiceWithEncryptedIdentifiersAndGetTheStoredData()
        {
            // AddVersion adds the Files row only when the file is new, so d7 stays the folder even
            // though the second AddForm passes "".
            server.AddForm("f1", "v1", 1, folderId: "d7");
            server.AddForm("f1", "v2", 2, "<Form><Info><Version>2</Version><Name>Café</Name></Info></Form>", new byte[] { 1, 2, 3 });
            License.LibraryID = "lib1";
            var library = new SytaZo.Library.Library();

            // With true, f1 is read as a file and its current version 2 comes back. With false, v1
            // is read as a version ID and its default XML comes back. The accented name checks
            // that non-ASCII text comes through unchanged.
            Assert.Equal("<Form><Info><Version>2</Version><Name>Café</Name></Info></Form>", library.FileGet("f1", true));
            Assert.Equal("<Form><Info><Version>1</Version></Info></Form>", library.FileGet("v1", false));
            // FileDocumentGet returns the document compressed; decompressing it gives back the
            // three stored bytes.
            Assert.Equal(new byte[] { 1, 2, 3 }, SytaZo.Encryption.Compression.Decompress(library.FileDocumentGet("f1")));
            Assert.Equal(2, library.FileGetCurrVersionNumber("f1"));
            Assert.Equal("d7", library.FileGetFolderID("f1"));
            // Only the lib1 users are listed, in the order they were stored.
            Assert.Equal(new[] { "Ann", "Bob" }, library.UsersGet().Tables[0].Rows.Cast<DataRow>().Select(r => r["Name"]));
        }

        [Fact]
        public void FileReviewerShowsTheReviewersAndStoresAnAddedOne()
        {
            server.Add("FileReviewers", "f1", "u1");
            server.Add("FileReviewers", "f2", "u2");
            using (var form = new Form())
            {
                var reviewer = new FileReviewer();
                form.Controls.Add(reviewer);
                form.Show();

                reviewer.LoadReviewers("f1");
                Assert.Equal(new[] { "Ann" }, Column(reviewer, "Name"));

                var grid = (GridEX)reviewer.Controls.Find("gridMain", true)[0];
                ((DataSet)grid.DataSource).Tables[grid.DataMember].Rows.Add("f1", "u2");
                reviewer.SaveData();
            }

            // The rows are sorted, so the order of storage does not matter. The f2 row must be
            // left as it was.
            Assert.Equal(new[] { "f1 u1", "f1 u2", "f2 u2" }, server.Data.Tables["FileReviewers"].Rows.Cast<DataRow>().Select(r => r[0] + " " + r[1]).OrderBy(s => s));
        }

        [Fact]
        public void PermissionsShowsTheUsersPermissionsOnTheFolderAndStoresAChange()
        {
            server.Add("FolderPermission", "d1", "u1", true, false, false);
            server.Add("FolderPermission", "d1", "u2", true, true, true);
            using (var form = new Form())
            {
                var permissions = new Permissions();
                form.Controls.Add(permissions);
                form.Show();

                permissions.LoadPermissions("d1", "u1");
                Assert.Equal(new object[] { true }, Column(permissions, "Read"));
                Assert.Equal(new object[] { false }, Column(permissions, "Write"));

                var grid = (GridEX)permissions.Controls.Find("gridMain", true)[0];
                // UpdateData commits the grid value to its data source before SavePermissions
                // reads it.
                grid.SetValue("Write", true);
                grid.UpdateData();
                permissions.SavePermissions("u1");
            }

            DataRow[] stored = server.Data.Tables["FolderPermission"].Select("FolderID='d1' AND UserID='u1'");
            // Exactly one row for d1 and u1 must remain, with Read and Write true and Delete
            // false.
            Assert.Equal(new object[] { true, true, false }, new[] { "Read", "Write", "Delete" }.Select(c => Assert.Single(stored)[c]));
        }

        /// <summary>The values a grid of the control shows in a column, row by row.</summary>
        internal static object[] Column(Control control, string column, string grid = "gridMain")
        {
            // Finds the first control with the given name anywhere under the control, then the
            // first DataGridView inside it. The index throws when no control has that name.
            var view = ControlTree.Find<DataGridView>(control.Controls.Find(grid, true)[0]);
            return view.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[column].Value).ToArray();
        }
    }
}
