/*
 * These tests load XML strings into the InfoFile and MetaData controls, find the controls inside
 * them with ControlTree, and check what those controls show. A click is made by calling the tree's
 * protected event methods through reflection, in the order a mouse would cause them. Controls that
 * need layout are put in a shown Form, so they get handles and the tree nodes get real Bounds.
 * After an edit in the grid, MetaData.Data is read back as XML to check the change.
 */
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using SytaZo.File.Info.UserControls;
using Xunit;

namespace SytaZo.Tests
{
    public class InfoFileTests
    {
        /// <summary>
        /// Name sits directly under File, while the repeated Child elements form a second table.
        /// The tree is then expected to list Child under the root node.
        /// </summary>
        const string Answers = "<File><Name>Ann</Name><Child><Kid>Tom</Kid></Child><Child><Kid>Eva</Kid></Child></File>";

        [Fact]
        public void LoadShowsTheTablesAndAClickOnATableShowsItsRows()
        {
            // Showing the form gives the tree nodes Bounds; the click point below is worked out
            // from them.
            using (var form = new Form())
            {
                var info = new InfoFile { Dock = DockStyle.Fill };
                form.Controls.Add(info);
                form.Show();

                info.Load(Answers);
                TreeView tree = ControlTree.Find<TreeView>(info);
                DataGridView grid = ControlTree.Find<DataGridView>(info);
                Assert.Equal("Info File", tree.Nodes[0].Text);
                Assert.Equal(new[] { "Child" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
                Assert.Equal("File", info.grdAnswerFile.DataMember);
                Assert.Equal("Ann", info.grdAnswerFile.GetValue("Name"));
                // The File_Id column, which links the tables, must be hidden in the grid.
                Assert.False(grid.Columns["File_Id"].Visible);
                Assert.False(info.grdAnswerFile.RecordNavigator);

                TreeNode child = tree.Nodes[0].Nodes[0];
                // Aims 2 pixels inside the node's top-left corner. Mouse down is raised before the
                // node click, as a real click does.
                var at = new MouseEventArgs(MouseButtons.Left, 1, child.Bounds.X + 2, child.Bounds.Y + 2, 0);
                ControlTree.Raise(tree, "OnMouseDown", at);
                ControlTree.Raise(tree, "OnNodeMouseClick", new TreeNodeMouseClickEventArgs(child, MouseButtons.Left, 1, at.X, at.Y));

                Assert.Equal("Child", info.grdAnswerFile.DataMember);
                Assert.Equal(new[] { "Tom", "Eva" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Kid"].Value));
                // The record navigator is off while the File table is shown and on once Child is
                // shown.
                Assert.True(info.grdAnswerFile.RecordNavigator);
            }
        }

        [Fact]
        public void ADocumentThatDeclaresADtdIsRefused()
        {
            var info = new InfoFile();

            // The document declares a DTD with an entity. Exactly one dialog is expected, answered
            // with OK, and nothing may load: the tree stays empty and no tables are created.
            var shown = Dialogs.Answer(() => info.Load("<!DOCTYPE File [<!ENTITY e \"x\">]><File><Name>&e;</Name></File>"), DialogResult.OK);

            Assert.Single(shown);
            Assert.Empty(ControlTree.Find<TreeView>(info).Nodes);
            Assert.Empty(info.Info.Tables);
        }

        [Fact]
        public void MetaDataComesBackWithAnEditMadeInTheGrid()
        {
            using (var form = new Form())
            {
                var meta = new MetaData { Dock = DockStyle.Fill };
                form.Controls.Add(meta);
                form.Show();
                meta.Load("<Meta><MetaData><Title>Lease</Title><Author>Ann</Author></MetaData></Meta>");

                DataGridView grid = ControlTree.Find<DataGridView>(meta);
                // Edits the cell through its editing control, as typing would, and EndEdit commits
                // the text to the data.
                grid.CurrentCell = grid.Rows[0].Cells["Title"];
                grid.BeginEdit(true);
                grid.EditingControl.Text = "Rent";
                grid.EndEdit();

                var doc = new XmlDocument();
                doc.LoadXml(meta.Data);
                Assert.Equal("Rent", doc.SelectSingleNode("/Meta/MetaData/Title").InnerText);
                Assert.Equal("Ann", doc.SelectSingleNode("/Meta/MetaData/Author").InnerText);

                // Data set again, e.g. for another file, holds that file's meta data alone.
                meta.Data = "<Meta><MetaData><Title>Loan</Title><Pages>3</Pages></MetaData></Meta>";
                doc.LoadXml(meta.Data);
                Assert.Equal("Loan", doc.SelectSingleNode("/Meta/MetaData/Title").InnerText);
                Assert.Equal("3", doc.SelectSingleNode("/Meta/MetaData/Pages").InnerText);
                // Only one MetaData element may remain, so setting Data replaces the rows instead
                // of adding to them.
                Assert.Single(doc.SelectNodes("/Meta/MetaData"));
                Assert.Equal(new[] { "Loan" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Title"].Value));
            }
        }
    }

    /// <summary>
    /// Reaches the controls inside a screen, and raises their events as a user's mouse would.
    /// </summary>
    static class ControlTree
    {
        /// <summary>
        /// Searches depth first and returns the root itself when it matches. Select is lazy, so the
        /// search stops at the first match in child order; it returns null when nothing matches.
        /// </summary>
        public static T Find<T>(Control root) where T : Control
        {
            if (root is T) return (T)root;
            return root.Controls.Cast<Control>().Select(Find<T>).FirstOrDefault(c => c != null);
        }

        /// <summary>
        /// Finds a non-public instance method on the control's runtime type whose one parameter
        /// type equals e's runtime type, and invokes it. If there is no such method, GetMethod
        /// returns null and the call throws.
        /// </summary>
        public static void Raise(Control control, string method, object e)
        {
            control.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { e.GetType() }, null)
                .Invoke(control, new[] { e });
        }
    }
}
