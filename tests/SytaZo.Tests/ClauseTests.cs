/*
 * Exercises the Clause control over a two-clause library written to temp files. The tests cover
 * loading, starting a new clause, saving to a given path or through a dialog, keeping the data
 * when a path is missing, and print preview. State is read through the dsClause DataSet, the Data
 * string, or the inner grid found with ControlTree.
 */
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SytaZo.Clauses.UserControls;
using Xunit;

namespace SytaZo.Tests
{
    public class ClauseTests
    {
        /// <summary>
        /// Each Clause has an ID, Name, Description and FileName. File contents are compared with
        /// this exact string, so a rewrite that changes any character fails the test.
        /// </summary>
        const string Library = "<ClauseLibrary>"
            + "<Clause><ID>1</ID><Name>Indemnity</Name><Description>Each holds the other harmless.</Description><FileName>a.doc</FileName></Clause>"
            + "<Clause><ID>2</ID><Name>Termination</Name><Description>Thirty days notice.</Description><FileName>b.rtf</FileName></Clause>"
            + "</ClauseLibrary>";

        [Fact]
        public void LoadNewGivesOneEmptyClauseThatIsSavedThroughTheDialog()
        {
            string file = Path.GetTempFileName();
            try
            {
                System.IO.File.WriteAllText(file, Library);
                var clause = new Clause();
                clause.LoadFile(file);

                // After LoadFile, LoadNew is expected to leave exactly one row in _Clause, with
                // Name, Description and FileName all null.
                clause.LoadNew();

                DataRow row = Assert.Single(clause.dsClause._Clause.Rows.Cast<DataRow>());
                Assert.True(new[] { "Name", "Description", "FileName" }.All(row.IsNull));
                // With no path, SaveData shows a Save As dialog. It is cancelled, and the file
                // must still equal Library character for character.
                Assert.Equal(new[] { "Save As" }, Dialogs.Answer(() => clause.SaveData()));
                Assert.Equal(Library, System.IO.File.ReadAllText(file));
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        [Fact]
        public void AnEditSavedToTheLibraryIsReadBackAndAMissingFileChangesNothing()
        {
            string file = Path.GetTempFileName();
            try
            {
                System.IO.File.WriteAllText(file, Library);
                using (var form = new Form())
                {
                    var clause = new Clause { Dock = DockStyle.Fill };
                    form.Controls.Add(clause);
                    form.Show();

                    clause.LoadFile(file);
                    DataGridView grid = ControlTree.Find<DataGridView>(clause);
                    Assert.Equal(new[] { "Indemnity", "Termination" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Name"].Value));

                    // Edits the second row's Name. SaveData(file) then writes to that path with no
                    // dialog.
                    grid.CurrentCell = grid.Rows[1].Cells["Name"];
                    grid.BeginEdit(true);
                    grid.EditingControl.Text = "Notice";
                    clause.SaveData(file);

                    string saved = clause.Data;
                    // Loading a missing path must leave Data as it was.
                    clause.LoadFile(file + ".missing");
                    Assert.Equal(saved, clause.Data);
                }

                var reread = new Clause();
                reread.LoadFile(file);
                Assert.Equal(new[] { "Indemnity", "Notice" }, reread.dsClause._Clause.Rows.Cast<DataRow>().Select(r => r["Name"]));
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        [Fact]
        public void PrintPreviewsTheClauses()
        {
            var clause = new Clause();
            // Data is set from XML text, with no file behind it.
            clause.Data = Library;

            clause.Print();

            using (Form preview = Application.OpenForms.Cast<Form>().Single(f => f is SytaZo.Forms.PrintPreview))
            {
                var page = (Bitmap)Assert.Single(preview.Controls[0].Controls.Cast<PictureBox>()).Image;
                // Rows 80–139 and columns 80–739; any pixel with brightness below 0.5 passes.
                Assert.Contains(Enumerable.Range(80, 60), y => Enumerable.Range(80, 660).Any(x => page.GetPixel(x, y).GetBrightness() < 0.5f));
            }
        }
    }
}
