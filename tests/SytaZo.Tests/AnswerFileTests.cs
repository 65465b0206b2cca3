/*
 * Drives the AnswerFile control the way a user would. Most tests show it on a Form, find its inner
 * TreeView and DataGridView with ControlTree.Find, type into grid cells and click toolbar items by
 * their text. Dialogs.Answer closes any modal dialog an action opens and records its caption.
 * Results are read back through Info's tables, grdAnswerFile, or a fresh AnswerFile given only a
 * FileName. Each test writes its temp files from the fixed Answers XML and deletes them in
 * finally.
 */
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using SytaZo.File.Answer.UserControls;
using Xunit;

namespace SytaZo.Tests
{
    // AnswerFile.ID, Load(), Save(...), Copy(...) and Delete() go through OleDb and Jet, which
    // this machine lacks; no test here sets ID or saves a control that has no file.
    public class AnswerFileTests
    {
        /// <summary>
        /// One File record with a Name and two nested Child records, each with a Kid. The asserts
        /// expect this to give a "File" table with columns Name and File_Id, where File_Id is the
        /// relation key DataSet inference adds for nested elements, plus a "Child" table with two
        /// rows.
        /// </summary>
        const string Answers = "<File><Name>Ann</Name><Child><Kid>Tom</Kid></Child><Child><Kid>Eva</Kid></Child></File>";

        /// <summary>
        /// Docks the control, adds it to the form and shows the form so its controls get handles,
        /// which grid editing and tree clicks need. The caller's using disposes the form and the
        /// control with it.
        /// </summary>
        static AnswerFile Shown(Form form)
        {
            var answer = new AnswerFile { Dock = DockStyle.Fill };
            form.Controls.Add(answer);
            form.Show();
            return answer;
        }

        /// <summary>
        /// Makes row 0's cell in the named column current and edits its text as typing would. No
        /// EndEdit is called, so the edit is left open for the save or click that comes next.
        /// </summary>
        static void Type(AnswerFile answer, string column, string text)
        {
            DataGridView grid = ControlTree.Find<DataGridView>(answer);
            grid.CurrentCell = grid.Rows[0].Cells[column];
            grid.BeginEdit(true);
            grid.EditingControl.Text = text;
        }

        /// <summary>
        /// Takes the one ToolStrip among the control's direct children and the one item whose Text
        /// matches exactly; Single throws if there are none or several. Enabled is forced to true
        /// because PerformClick raises Click only on an enabled item.
        /// </summary>
        static void Click(AnswerFile answer, string button)
        {
            ToolStripItem item = answer.Controls.OfType<ToolStrip>().Single().Items.Cast<ToolStripItem>().Single(i => i.Text == button);
            item.Enabled = true;
            item.PerformClick();
        }

        [Fact]
        public void AFileShowsItsTablesAMissingFileClearsThemAndReadXmlShowsThemAgain()
        {
            // GetTempFileName creates an empty file. It is then overwritten with Answers and
            // removed in finally.
            string file = Path.GetTempFileName();
            try
            {
                System.IO.File.WriteAllText(file, Answers);
                using (var form = new Form())
                {
                    AnswerFile answer = Shown(form);
                    TreeView tree = ControlTree.Find<TreeView>(answer);
                    DataGridView grid = ControlTree.Find<DataGridView>(answer);

                    // Setting FileName loads the file. The tree's root is expected to read "Info
                    // File", with one child node per nested table.
                    answer.FileName = file;
                    Assert.Equal("Info File", tree.Nodes[0].Text);
                    Assert.Equal(new[] { "Child" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
                    Assert.Equal("File", answer.grdAnswerFile.DataMember);
                    Assert.Equal("Ann", answer.grdAnswerFile.GetValue("Name"));

                    // For a path that does not exist, the tree's children and the grid's columns
                    // are expected to be cleared and FileName to read "".
                    answer.FileName = file + ".missing";
                    Assert.Empty(tree.Nodes[0].Nodes);
                    Assert.Equal(0, grid.ColumnCount);
                    Assert.Equal("", answer.FileName);

                    // ReadXML takes the XML text itself rather than a path, and brings back the
                    // same tree and first row.
                    answer.ReadXML(Answers);
                    Assert.Equal(new[] { "Child" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
                    Assert.Equal("Ann", answer.grdAnswerFile.GetValue("Name"));

                    // A read-only control stays so when a file is shown.
                    answer.AllowEdit = false;
                    answer.ReadXML(Answers);
                    Assert.False(answer.AllowEdit);
                    tree.SelectedNode = tree.Nodes[0].Nodes[0];
                    // ControlTree.Raise invokes the tree's protected OnNodeMouseClick by name, as
                    // a left click on the selected node would. The grid then switches to the Child
                    // table.
                    ControlTree.Raise(tree, "OnNodeMouseClick", new TreeNodeMouseClickEventArgs(tree.SelectedNode, MouseButtons.Left, 1, 0, 0));
                    Assert.Equal("Child", answer.grdAnswerFile.DataMember);
                    Assert.False(answer.AllowEdit);
                    // After the table switch, the Janus grid's AllowDelete is still False.
                    Assert.Equal(Janus.Windows.GridEX.InheritableBoolean.False, answer.grdAnswerFile.AllowDelete);
                }
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        [Fact]
        public void AnEditGoesBackToItsFileOnSaveAndToAnotherOnSaveAsFile()
        {
            // The loaded file, and the target that SaveAsFile writes to.
            string file = Path.GetTempFileName(), other = Path.GetTempFileName();
            try
            {
                // A table may hold a field named File.
                System.IO.File.WriteAllText(file, Answers.Replace("</File>", "<Attachment><File>a.doc</File></Attachment></File>"));
                using (var form = new Form())
                {
                    AnswerFile answer = Shown(form);
                    answer.FileName = file;
                    // SaveAsFile(other) runs before Save(). Both files are read back with the edit
                    // below, so Save is expected to write to the loaded file even after a save-as.
                    Type(answer, "Name", "Bob");

                    answer.SaveAsFile(other);
                    answer.Save();
                }

                // Reads the raw file. After the save, the nested Attachment/File element still
                // holds its text.
                Assert.Equal("a.doc", XDocument.Load(file).Root.Element("Attachment").Element("File").Value);
                foreach (string saved in new[] { file, other })
                {
                    // A fresh, unshown AnswerFile given only FileName is enough to read a saved
                    // file through Info. Both Child rows must come back in order.
                    var reread = new AnswerFile { FileName = saved };
                    Assert.Equal("Bob", reread.Info.Tables["File"].Rows[0]["Name"]);
                    Assert.Equal(new[] { "Tom", "Eva" }, reread.Info.Tables["Child"].Rows.Cast<DataRow>().Select(r => r["Kid"]));
                }
            }
            finally
            {
                System.IO.File.Delete(file);
                System.IO.File.Delete(other);
            }
        }

        [Fact]
        public void FieldsAreAddedRenamedAndDeletedFromTheToolbar()
        {
            using (var form = new Form())
            {
                AnswerFile answer = Shown(form);
                answer.ReadXML(Answers);
                DataColumnCollection columns = answer.Info.Tables["File"].Columns;

                // Cancel on Add Field leaves only the two inferred columns.
                Dialogs.Answer(() => Click(answer, "Add Field"), DialogResult.Cancel);
                Assert.Equal(new[] { "Name", "File_Id" }, columns.Cast<DataColumn>().Select(c => c.ColumnName));
                // Answer returns the captions of the dialogs it closed: here one, "Field Name".
                // With OK, a column named FieldName is added, without the space.
                Assert.Equal(new[] { "Field Name" }, Dialogs.Answer(() => Click(answer, "Add Field"), DialogResult.OK));
                Assert.Contains("FieldName", columns.Cast<DataColumn>().Select(c => c.ColumnName));

                // Typing "" only makes a cell in the new column current. The rename below is
                // expected to act on that column.
                Type(answer, "FieldName", "");
                // fill types Phone into the dialog's TextBox before it closes. With Cancel, the
                // column keeps its name.
                Dialogs.Answer(() => Click(answer, "Rename Field"), DialogResult.Cancel, f => ControlTree.Find<TextBox>(f).Text = "Phone");
                Assert.True(columns.Contains("FieldName"));
                Dialogs.Answer(() => Click(answer, "Rename Field"), DialogResult.OK, f => ControlTree.Find<TextBox>(f).Text = "Phone");
                Assert.False(columns.Contains("FieldName"));
                Assert.True(columns.Contains("Phone"));

                Type(answer, "Phone", "");
                // Clicked without Dialogs.Answer, so a modal dialog here would stop the test.
                Click(answer, "Delete Field");
                Assert.False(columns.Contains("Phone"));
                Assert.True(columns.Contains("Name"));
                // The grid's own column layout must drop the field too, not only the DataTable.
                Assert.DoesNotContain("Phone", answer.grdAnswerFile.Tables[0].Columns.Select(c => c.Key));
            }
        }

        [Fact]
        public void UserDataIsReadFromAndSavedToTheFileBesideTheProgram()
        {
            // The path LoadUserData is expected to read. Any User.ixml already beside the program
            // is overwritten here and deleted afterwards.
            string file = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "User.ixml");
            try
            {
                System.IO.File.WriteAllText(file, "<File><Name>Ann</Name><Company>Acme</Company></File>");
                using (var form = new Form())
                {
                    AnswerFile answer = Shown(form);
                    // isUserInfo is set before LoadUserData is called.
                    answer.isUserInfo = true;
                    answer.LoadUserData();
                    Assert.Equal("Ann", answer.grdAnswerFile.GetValue("Name"));

                    Type(answer, "Company", "Widgets");
                    Click(answer, "Save User Info");
                }

                // Save User Info is expected to have written back to that same file, so a fresh
                // AnswerFile reads the new Company.
                Assert.Equal("Widgets", new AnswerFile { FileName = file }.Info.Tables["File"].Rows[0]["Company"]);
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        [Fact]
        public void ExportSaysSoWhenNothingIsLoadedAndElseAsksWhereToSave()
        {
            var answer = new AnswerFile();

            // This control is never shown. With nothing loaded, SaveDBAsFile is expected to show
            // one dialog captioned "Error", which the default Cancel closes.
            Assert.Equal(new[] { "Error" }, Dialogs.Answer(() => answer.SaveDBAsFile()));

            answer.ReadXML(Answers);
            // Once data is loaded, the Export item opens a Save As dialog instead; Cancel closes
            // it without saving.
            Assert.Equal(new[] { "Save As" }, Dialogs.Answer(() => Click(answer, "Export as XML File")));
        }

        [Fact]
        public void TheSearchButtonRaisesSearched()
        {
            var answer = new AnswerFile();
            object sender = null;
            answer.Searched += (s, e) => sender = s;

            // The button is made Visible before PerformClick. The handler only records the sender.
            answer.btnSearch.Visible = true;
            answer.btnSearch.PerformClick();

            Assert.NotNull(sender);
        }

        [Fact]
        public void PrintPreviewsTheShownTable()
        {
            var answer = new AnswerFile();
            answer.ReadXML(Answers);

            // Print leaves a PrintPreview form open. The test finds it among OpenForms and
            // disposes it.
            answer.Print();

            using (Form preview = Application.OpenForms.Cast<Form>().Single(f => f is SytaZo.Forms.PrintPreview))
            {
                // The preview's first control must hold exactly one PictureBox, whose Image is the
                // page Bitmap.
                var page = (Bitmap)Assert.Single(preview.Controls[0].Controls.Cast<PictureBox>()).Image;
                // Range(100, 40) gives rows 100–139, and Range(80, 660) gives columns 80–739. The
                // test passes if any pixel in that band has brightness below 0.5.
                Assert.Contains(Enumerable.Range(100, 40), y => Enumerable.Range(80, 660).Any(x => page.GetPixel(x, y).GetBrightness() < 0.5f));
            }
        }
    }
}
