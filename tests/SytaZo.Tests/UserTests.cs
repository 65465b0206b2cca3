/*
 * Each test gets a fresh fixture with two lib1 users, two groups and u1 in Reviewers. The User
 * control is shown in a form that Dispose closes, and the static License.Level is put back.
 * Dialogs.Answer runs an action, answers the dialogs it shows with the given result, and returns a
 * list; ["Save"] marks the one prompt about unsaved edits. Stored and Cell read the server's rows
 * and the grid cells directly.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SytaZo.SystemFramework.Helper.License;
using Xunit;

namespace SytaZo.Tests
{
    public class UserTests : IDisposable
    {
        readonly WebServicesFixture server = new WebServicesFixture();
        readonly License.Levels savedLevel = License.Level;
        readonly Form form = new Form();
        readonly SytaZo.User.UserControls.User user = new SytaZo.User.UserControls.User();

        public UserTests()
        {
            server.Add("USers", "u1", "lib1", "Ann", "ann@example.org", true);
            server.Add("USers", "u2", "lib1", "Bob", "bob@example.org", false);
            server.Add("Groups", "g1", "Editors");
            server.Add("Groups", "g2", "Reviewers");
            server.Add("UserGroups", "u1", "g2");
            form.Controls.Add(user);
            form.Show();
        }

        public void Dispose()
        {
            License.Level = savedLevel;
            form.Dispose();
            server.Dispose();
        }

        [Fact]
        public void LoadDataShowsTheUserAndShowsTheGroupsOnlyToAnOnlineAdministrator()
        {
            // At this level the groups grid is shown. Member is false for Editors and true for
            // Reviewers because of u1's UserGroups row.
            License.Level = License.Levels.SytaZoDocServices;
            user.LoadData("u1");

            Assert.Equal(new[] { "Ann" }, LibraryTests.Column(user, "Name"));
            Assert.Equal(new[] { "Editors", "Reviewers" }, LibraryTests.Column(user, "Name", "grdGroups"));
            Assert.Equal(new object[] { false, true }, LibraryTests.Column(user, "Member", "grdGroups"));
            Assert.True(Grid("grdGroups").Visible);

            // At Trial level the groups grid is hidden for the next user loaded.
            License.Level = License.Levels.Trial;
            user.LoadData("u2");

            Assert.Equal(new[] { "Bob" }, LibraryTests.Column(user, "Name"));
            Assert.False(Grid("grdGroups").Visible);
        }

        [Fact]
        public void SwitchingUserAfterAnEditAsksToSave()
        {
            user.LoadData("u1");
            Cell("gridMain", "Name").Value = "Anne";

            // Cancel keeps u1 loaded and saves nothing, so the server still holds Ann.
            Assert.Equal(new[] { "Save" }, Dialogs.Answer(() => user.UserID = "u2", DialogResult.Cancel));
            Assert.Equal("u1", user.UserID);
            Assert.Equal("Ann", Stored("u1")["Name"]);
            // Cancel keeps the edited user on show, whether another is loaded or a new one made.
            Assert.Equal(new[] { "Save" }, Dialogs.Answer(() => user.LoadData("u2"), DialogResult.Cancel));
            Assert.Equal(new[] { "Anne" }, LibraryTests.Column(user, "Name"));
            Assert.Equal(new[] { "Save" }, Dialogs.Answer(() => user.New(), DialogResult.Cancel));
            Assert.Equal(new object[] { "u1" }, LibraryTests.Column(user, "ID"));
            Assert.Equal(new[] { "Anne" }, LibraryTests.Column(user, "Name"));
            Assert.Equal("u1", user.UserID);

            // Yes saves Anne for u1 and then switches to u2. Switching back with no edit shows no
            // dialog.
            Assert.Equal(new[] { "Save" }, Dialogs.Answer(() => user.UserID = "u2", DialogResult.Yes));
            Assert.Equal("u2", user.UserID);
            Assert.Equal("Anne", Stored("u1")["Name"]);
            Assert.Empty(Dialogs.Answer(() => user.UserID = "u1"));
        }

        [Fact]
        public void NewUserIsSavedWithItsGroupsAndReadBack()
        {
            user.LoadData("u1");
            user.New();
            string id = user.UserID;
            // New gives the user a GUID as its ID and shows one row with it.
            Assert.True(Guid.TryParse(id, out _));
            Assert.Equal(new object[] { id }, LibraryTests.Column(user, "ID"));

            Cell("gridMain", "Name").Value = "Dee";
            Cell("grdGroups", "Member").Value = true;
            user.SaveData();
            user.LoadData(id);

            Assert.Equal(new[] { "Dee" }, LibraryTests.Column(user, "Name"));
            Assert.Equal(new object[] { true, true }, LibraryTests.Column(user, "Member", "grdGroups"));
            // Saving the new user must leave u1's row unchanged.
            Assert.Equal("Ann", Stored("u1")["Name"]);
        }

        [Fact]
        public void DeleteRemovesTheUserOnTheServerAndNewThenGivesOneRow()
        {
            user.LoadData("u1");
            user.Delete();

            // Delete removes u1 and its only UserGroups row, but not u2.
            Assert.Null(Stored("u1"));
            Assert.Empty(server.Data.Tables["UserGroups"].Rows);
            Assert.NotNull(Stored("u2"));

            user.New();
            Assert.Equal(new object[] { user.UserID }, LibraryTests.Column(user, "ID"));
        }

        /// <summary>
        /// Returns the first control with this name anywhere under the User control; it throws when
        /// there is none.
        /// </summary>
        Janus.Windows.GridEX.GridEX Grid(string name)
        {
            return (Janus.Windows.GridEX.GridEX)user.Controls.Find(name, true)[0];
        }

        DataGridViewCell Cell(string grid, string column)
        {
            return ControlTree.Find<DataGridView>(Grid(grid)).Rows[0].Cells[column];
        }

        DataRow Stored(string id)
        {
            // SingleOrDefault returns null when no row has the ID and throws when more than one
            // does.
            return server.Data.Tables["USers"].Select("ID='" + id + "'").SingleOrDefault();
        }
    }
}
