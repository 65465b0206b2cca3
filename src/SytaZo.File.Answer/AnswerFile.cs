/*
 * A WinForms user control that shows an XML-backed DataSet, Info, as a tree of its tables beside a
 * grid. The data comes from an XML file through FileName, or from a database row keyed by ID,
 * whose setter calls Load to read the Info and InfoData rows. LoadAnswerFile binds the grid to a
 * table and rebuilds the tree. Clicking a tree node rebinds the grid to that node's table. Saving
 * writes back to the file when FileName names an existing file, and otherwise updates or inserts
 * database rows. The field-editing and save toolbar items are enabled only after a Load succeeds.
 */
#region

using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using SytaZo.Forms;
using SytaZo.SystemFramework;
using SytaZo.SystemFramework.Properties;

#endregion

namespace SytaZo.File.Answer.UserControls
{
    public class AnswerFile : UserControl
    {
        /// <summary>
        /// When the path exists, Info is replaced by a new DataSet read from that XML, the view is
        /// rebuilt on the "File" table, and only then is the name stored. A missing path calls
        /// Clear, which resets the name to "". If ReadXml throws, the message is shown and the
        /// previous name is kept.
        /// </summary>
        public string FileName
        {
            get { return m_FileName; }
            set
            {
                try
                {
                    if (System.IO.File.Exists(value))
                    {
                        Info = new DataSet();
                        Info.ReadXml(value, XmlReadMode.Auto);

                        LoadAnswerFile("File");
                        m_FileName = value;
                    }
                    else { Clear(); }
                }
                catch (Exception ex) { MessageBox.Show(ex.Message); }
            }
        }

        public void AddMdiChild(string Path)
        {
        }
        /// <summary>
        /// Parses an XML string into a fresh DataSet and shows its "File" table. Unlike the
        /// FileName setter, it leaves both the file name and ID unchanged. Parse errors are shown
        /// here and are not passed on, so Load still treats the call as a success.
        /// </summary>
        public void ReadXML(string Data)
        {
            try
            {
                Info = new System.Data.DataSet();
                var XMLData = new StringReader(Data);
                Info.ReadXml(XMLData, System.Data.XmlReadMode.Auto);
                LoadAnswerFile("File");
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }
        void LoadInfoData ()
        {
        }
        /// <summary>
        /// Removes the grid structure and the root's child nodes, but keeps the root node itself.
        /// Info is not touched.
        /// </summary>
        private void Clear()
        {
            grdAnswerFile.ClearStructure();
            if (tvAnswerFile.Nodes.Count > 0)
                tvAnswerFile.Nodes[0].Nodes.Clear();
            m_FileName = "";
        }
        /// <summary>
        /// The getter returns true only when the grid's AllowEdit is exactly True. The setter
        /// switches editing and deleting together. LoadAnswerFileGrid reads this value, so setting
        /// it to false stays in force across table reloads.
        /// </summary>
        public bool AllowEdit
        {
            get
            {
                if (grdAnswerFile.AllowEdit == Janus.Windows.GridEX.InheritableBoolean.True)
                    return true;
                else return false;
            }
            set
            {
                if (value)
                {
                    this.grdAnswerFile.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.True;
                    this.grdAnswerFile.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.True;
                }
                else
                {
                    this.grdAnswerFile.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.False;
                    this.grdAnswerFile.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.False;
                }
            }
        }
        /// <summary>
        /// The grid is built before the tree is rebuilt. As a result, the selected-node check
        /// inside LoadAnswerFileGrid sees the tree as it was before this call.
        /// </summary>
        void LoadAnswerFile(string tblName)
        {
            try
            {

                LoadAnswerFileGrid(tblName);
                LoadTreeViewTables();
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }
        /// <summary>
        /// Refuses to save when the "File" table has no columns. If Info has no "File" table at
        /// all, the resulting exception goes to the handler. On OK, the chosen path is passed to
        /// SaveAsFile.
        /// </summary>
        public void SaveDBAsFile()
        {
            try
            {
                if (Info.Tables["File"].Columns.Count == 0)
                {
                    MessageBox.Show("No InfoFileloaded.", "Error", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                var sfDialog = new SaveFileDialog();
                sfDialog.DefaultExt = ".ixml";
                sfDialog.RestoreDirectory = true;
                sfDialog.InitialDirectory = Paths.Default.QuestionFiles;
                sfDialog.Filter = "SytaZo Info Files (*.ixml;*.axml;*.xml)|*.ixml;*.axml;*.xml";

                if (sfDialog.ShowDialog() == DialogResult.OK)
                {
                    SaveAsFile(sfDialog.FileName);
                }
            }
            catch (Exception ex) { ExceptionHandler.HandleException(ex, false); }
        }
        /// <summary>
        /// The grid's Validate runs before AcceptChanges and WriteXml, so any edit the grid commits
        /// on validation is in Info when the file is written. AcceptChanges marks every row as
        /// unchanged.
        /// </summary>
        public void SaveAsFile(string fName)
        {
            try
            {
                this.grdAnswerFile.Validate();
                this.Info.AcceptChanges();
                this.Info.WriteXml(fName);
            }
            catch (Exception ex) { ExceptionHandler.HandleException(ex); }
        }
        /// <summary>
        /// With a non-empty FileName, the GetXml text is cut at its last "&lt;/File&gt;" and the
        /// tag is appended again, which drops anything after it. For example,
        /// "&lt;File&gt;..&lt;/File&gt;\r\n" becomes "&lt;File&gt;..&lt;/File&gt;". When the tag is
        /// absent, LastIndexOf returns -1, Remove throws, and the message is shown. An empty name
        /// falls back to Save(). That cannot loop back here, because Save() only calls this method
        /// for an existing file, which implies a non-empty name.
        /// </summary>
        void SaveAnswerFile()
        {
            try
            {
                if ((FileName != null) && (FileName != ""))
                {
                    Info.AcceptChanges();
                    string data = Info.GetXml();
                    data = data.Remove(data.LastIndexOf("</File>"));
                    data += "</File>";
                    var sw = new System.IO.StreamWriter(FileName);
                    sw.Write(data);
                    sw.Close();
                }
                else Save();
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }
        /// <summary>
        /// Returns at once when the license is online or in design mode. A null ID is queried as
        /// "". When no Info row matches, ExecuteScalar returns null and ToString throws, so the
        /// catch disables the menu items. If no InfoData row matches, InfoData keeps its previous
        /// row.
        /// </summary>
        public void Load()
        {
            if(SytaZo.SystemFramework.Helper.License.License.isOnline)return;
            if(this.DesignMode)return;
            try
            {
                Clear();
                var cmdShow = new OleDbCommand();
                cmdShow.CommandText = "Select Info from Info Where ID = @ID";
                cmdShow.Parameters.AddWithValue("@ID", ID ?? "");
                cmdShow.CommandType = CommandType.Text;
                cmdShow.Connection = SytaZo.Data.DataHelper.AccessConnection;
                string Data = cmdShow.ExecuteScalar().ToString();
                ReadXML(Data);
                var daInfoData = new OleDbDataAdapter("Select * from InfoData Where ID = @ID", SytaZo.Data.DataHelper.AccessConnection);
                daInfoData.SelectCommand.Parameters.AddWithValue("@ID", ID ?? "");
                var dtInfoData = new DataTable();
                daInfoData.Fill(dtInfoData);
                if (dtInfoData.Rows.Count > 0)
                {
                    this.InfoData = dtInfoData.Rows[0];
                }
                SetMenuItems(true);
            }
            catch (Exception) { SetMenuItems(false); }
        }
        /// <summary>
        /// Called with true after a successful Load and with false when Load fails.
        /// </summary>
        void SetMenuItems(bool enabled)
        {
            mnuAddField.Enabled = enabled;
            mnuDeleteField.Enabled = enabled;
            mnuRenameField.Enabled = enabled;
            mnuSaveInfoFile.Enabled = enabled;
            this.mnuSaveInfoFile2.Enabled = enabled;
        }
        /// <summary>
        /// Needs an existing ID. It then gives m_ID a fresh GUID directly, bypassing the ID setter,
        /// so nothing is reloaded. It inserts new Info and InfoData rows from the current Info XML,
        /// and the control afterwards refers to the copy. Insertflds is a comma-separated column
        /// list, and InsertfldValues is the matching value text spliced into the statement as
        /// written. Exceptions are rethrown to the caller.
        /// </summary>
        public void Copy(string Insertflds, string InsertfldValues, string UpdateValues)
        {
            try
            {
                if ((ID == null) || (ID == ""))
                {
                    MessageBox.Show("No InfoFile selected.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                var cmdSave = new OleDbCommand();
                cmdSave.Connection = SytaZo.Data.DataHelper.AccessConnection;
                string strSQL = "";

                {
                    m_ID = System.Guid.NewGuid().ToString();
                    strSQL = "Insert Into Info (ID, Info) Values ('" + ID + "', @Data)";
                    var param = new OleDbParameter("@Data", Info.GetXml());
                    cmdSave.Parameters.Add(param);
                    cmdSave.CommandText = strSQL;
                    cmdSave.ExecuteNonQuery();
                    strSQL = "Insert Into InfoData (ID," + Insertflds + ") Values ('" + ID + "'," + InsertfldValues + ")";
                    cmdSave.CommandText = strSQL;
                    cmdSave.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// An empty or null ID gets a new GUID, and rows are inserted into both tables. Otherwise
        /// the Info XML is updated, and then InfoData is updated with UpdateValues spliced in as
        /// the SET clause, for example "Name='x', Age=3". Exceptions are rethrown to the caller.
        /// </summary>
        public void Save(string Insertflds, string InsertfldValues, string UpdateValues)
        {
            try
            {
                var cmdSave = new OleDbCommand();
                cmdSave.Connection = SytaZo.Data.DataHelper.AccessConnection;
                string strSQL = "";

                {
                    if ((ID == "" || ID == null))
                    {
                        m_ID = System.Guid.NewGuid().ToString();
                        strSQL = "Insert Into Info (ID, Info) Values ('" + ID + "', @Data)";
                        var param = new OleDbParameter("@Data", Info.GetXml());
                        cmdSave.Parameters.Add(param);
                        cmdSave.CommandText = strSQL;
                        cmdSave.ExecuteNonQuery();
                        strSQL = "Insert Into InfoData (ID," + Insertflds + ") Values ('" + ID + "'," + InsertfldValues + ")";
                        cmdSave.CommandText = strSQL;
                        cmdSave.ExecuteNonQuery();
                    }
                    else
                    {
                        // OLE DB binds parameters by position, so @Data is added before @ID to
                        // match the placeholders' order in the SQL.
                        strSQL = "Update Info Set Info = @Data Where ID = @ID";
                        var param = new OleDbParameter("@Data", Info.GetXml());
                        cmdSave.Parameters.Add(param);
                        cmdSave.Parameters.AddWithValue("@ID", ID);
                        cmdSave.CommandText = strSQL;
                        cmdSave.ExecuteNonQuery();
                        strSQL = "Update InfoData Set " + UpdateValues + " Where ID = @ID";
                        // Clearing the parameters leaves @ID as the only one. Otherwise @Data
                        // would bind by position to the single placeholder in this statement.
                        cmdSave.Parameters.Clear();
                        cmdSave.Parameters.AddWithValue("@ID", ID);
                        cmdSave.CommandText = strSQL;
                        cmdSave.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// An existing file is written through SaveAnswerFile. Otherwise only the Info row for ID
        /// is updated, with null sent as "". When no row matches, nothing is updated and nothing is
        /// inserted.
        /// </summary>
        public void Save()
        {
            try
            {
                if (System.IO.File.Exists(FileName))
                {
                    SaveAnswerFile();
                    return;
                }

                var cmdSave = new OleDbCommand();
                cmdSave.Connection = SytaZo.Data.DataHelper.AccessConnection;
                string strSQL = "";
                {

                    {
                        strSQL = "Update Info Set Info = @Data   Where ID = @ID";
                        var param = new OleDbParameter("@Data", Info.GetXml());
                        cmdSave.Parameters.Add(param);
                        cmdSave.Parameters.AddWithValue("@ID", ID ?? "");
                        cmdSave.CommandText = strSQL;
                        cmdSave.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        public void Delete()
        {
            try
            {
                if ((ID == null) || (ID == ""))
                {
                    MessageBox.Show("No InfoFile selected.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                var cmdSave = new OleDbCommand();
                    cmdSave.Connection = SytaZo.Data.DataHelper.AccessConnection;
                string strSQL = "";
                strSQL = "Delete From Info Where ID = @ID";
                cmdSave.Parameters.AddWithValue("@ID", ID);
                cmdSave.CommandText = strSQL;
                cmdSave.ExecuteNonQuery();

                strSQL = "Delete From InfoData Where ID = @ID";
                cmdSave.CommandText = strSQL;
                cmdSave.ExecuteNonQuery();

                tvAnswerFile.Nodes.Clear();
                grdAnswerFile.ClearStructure();
            }
            catch (Exception ex) { throw ex; }
        }

        void setGridView()
        {
        }
        /// <summary>
        /// Each load first resets the grid to a read-only card view of tblName, without a
        /// navigator. Because AllowDelete is set to False here, the root table never allows
        /// deleting, even when AllowEdit was set true. The grid is hidden while RetrieveStructure
        /// runs, and errors from that call are ignored. If no tables result, Tables[0] throws
        /// ArgumentOutOfRangeException, which the first catch shows.
        /// </summary>
        void LoadAnswerFileGrid(string tblName)
        {
            try
            {
                this.grdAnswerFile.AllowAddNew = Janus.Windows.GridEX.InheritableBoolean.False;
                this.grdAnswerFile.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.False;
                this.grdAnswerFile.View = Janus.Windows.GridEX.View.CardView;
                this.grdAnswerFile.RecordNavigator = false;
                this.grdAnswerFile.CardCaptionPrefix = tblName;
                this.grdAnswerFile.DataMember = tblName;
                this.grdAnswerFile.DataSource = this.Info;
                this.grdAnswerFile.SuspendLayout();
                this.grdAnswerFile.Visible = false;
                try
                {
                    this.grdAnswerFile.RetrieveStructure();
                }
                catch { }
                Application.DoEvents();
                grdAnswerFile.Tables[0].PreviewRow = true;
                // ID and ParentID columns, and columns ending in "_Id", are hidden both on screen
                // and in print. ReadXml adds "_Id" columns as relation keys for nested elements.
                foreach (Janus.Windows.GridEX.GridEXTable table in grdAnswerFile.Tables)
                {
                    if (table.Columns.Contains("ID"))
                    {
                        table.Columns["ID"].Visible = false;
                        table.Columns["ID"].PrintMode = Janus.Windows.GridEX.ColumnPrintMode.Never;
                    }
                    if (table.Columns.Contains("ParentID"))
                    {
                        table.Columns["ParentID"].Visible = false;
                        table.Columns["ParentID"].PrintMode = Janus.Windows.GridEX.ColumnPrintMode.Never;
                    }
                    foreach (Janus.Windows.GridEX.GridEXColumn column in table.Columns)
                        if (column.Key.EndsWith("_Id"))
                        {
                            column.Visible = false;
                            column.PrintMode = Janus.Windows.GridEX.ColumnPrintMode.Never;
                        }
                }
                // A selected child node, which has Level greater than 0, switches to a table view
                // with a navigator. New rows are placed after the current row. Adding and deleting
                // are allowed only when editing is not disabled.
                if (tvAnswerFile.SelectedNode != null)
                    if (tvAnswerFile.SelectedNode.Level > 0)
                    {
                        this.grdAnswerFile.View = Janus.Windows.GridEX.View.TableView;
                        if (this.grdAnswerFile.AllowEdit != Janus.Windows.GridEX.InheritableBoolean.False)
                        {
                            this.grdAnswerFile.AllowAddNew = Janus.Windows.GridEX.InheritableBoolean.True;
                            this.grdAnswerFile.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.True;
                        }
                        this.grdAnswerFile.NewRowPosition = Janus.Windows.GridEX.NewRowPosition.AfterCurrentRow;
                        this.grdAnswerFile.RecordNavigator = true;
                    }
            }
            catch (ArgumentOutOfRangeException er)
            {
                MessageBox.Show(er.Message);
            }
            catch (Exception er)
            {
                MessageBox.Show(er.Message);
            }
            // This runs even after a caught error, so the grid always becomes visible again. An
            // AllowEdit that is not False, such as the default value, is forced to True.
            if (this.grdAnswerFile.AllowEdit != Janus.Windows.GridEX.InheritableBoolean.False)
                this.grdAnswerFile.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdAnswerFile.Visible = true;
            this.grdAnswerFile.ResumeLayout();
        }
        /// <summary>
        /// Builds one root node tagged "File" and one direct child per other table, so nested
        /// tables appear flat. Each child's tag is the table name, which the click handler passes
        /// to LoadAnswerFileGrid. Errors leave a partial tree and are not reported.
        /// </summary>
        void LoadTreeViewTables()
        {
            try
            {
                tvAnswerFile.Nodes.Clear();
                var tnParent = new TreeNode();
                tnParent.Name = "ndRoot";
                tnParent.Text = "Info File";
                tnParent.Tag = "File";
                tnParent.SelectedImageKey = "AnswerFile";
                tnParent.ImageKey = "AnswerFile";
                tvAnswerFile.Nodes.Add(tnParent);
                foreach (DataTable table in Info.Tables)
                {
                    if (table.TableName != "File")
                    {
                        addChildNode(tnParent, table.TableName);
                    }
                }
                tvAnswerFile.ExpandAll();
            }
            catch (Exception)
            {
            }
        }
        TreeNode addChildNode(TreeNode tnParent, string tblName)
        {
            var tnChild = new TreeNode();
            tnChild.Text = tblName;
            tnChild.Tag = tblName;
            tnChild.SelectedImageKey = "Repeat";
            tnChild.ImageKey = "Repeat";
            tnParent.Nodes.Add(tnChild);
            return tnChild;
        }
        /// <summary>
        /// The tree's MouseDown has already selected the node under the cursor, so the Level check
        /// in LoadAnswerFileGrid sees the clicked node.
        /// </summary>
        private void tvAnswerFile_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            LoadAnswerFileGrid(e.Node.Tag.ToString());
        }
        private void grdAnswerFile_CellEdited(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
        {
        }
        /// <summary>
        /// Text containing "base64" is treated as an XmlSerializer form of a byte array, a
        /// base64Binary element. It is decoded into a Bitmap, and the cell's text is replaced by a
        /// 24x24 thumbnail. On any failure the cell keeps its text.
        /// </summary>
        private void LoadPictureData(string data, Janus.Windows.GridEX.GridEXCell cell)
        {
            try
            {
                if ((data == null) || (data == ""))
                    return;
                if (data.Contains("base64"))
                {
                    var sReader = new StringReader(data);
                    var serializer = new XmlSerializer(typeof(byte[]));
                    var img = new Bitmap(new MemoryStream((byte[]) serializer.Deserialize(sReader)));
                    cell.Text = "";
                    Image PictureData = img.GetThumbnailImage(24, 24, ThumbnailCallback, new IntPtr());
                    img.Dispose();
                    cell.Image = PictureData;
                }
            }
            catch { }
        }
        /// <summary>
        /// Passed as the abort callback that GetThumbnailImage requires.
        /// </summary>
        public bool ThumbnailCallback()
        {
            return false;
        }
        /// <summary>
        /// Every cell of a loading row is checked for picture text and handed to LoadPictureData.
        /// Errors are ignored.
        /// </summary>
        private void grdAnswerFile_LoadingRow(object sender, Janus.Windows.GridEX.RowLoadEventArgs e)
        {
            try
            {
                foreach (Janus.Windows.GridEX.GridEXCell cell in e.Row.Cells)
                {
                    string data = cell.Value.ToString();
                    if (data.Contains("base64"))
                    {
                        LoadPictureData(data, cell);
                    }
                }
            }
            catch { }
        }
        private void chkCardView_CheckedChanged(object sender, EventArgs e)
        {
            setGridView();
        }

        private void mnuItemClick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// In user-info mode this writes User.ixml next to the executable without a dialog, which
        /// is the same path LoadUserData reads. Otherwise it asks for a path through SaveDBAsFile.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (isUserInfo)
            {
                string path = System.IO.Path.GetDirectoryName(Application.ExecutablePath);
                path = path + "\\User.ixml";
                this.SaveAsFile(path);

            }
            else
                this.SaveDBAsFile();
        }
        /// <summary>
        /// The first InfoData row for the current ID, set by Load.
        /// </summary>
        public DataRow InfoData;
        /// <summary>
        /// Written directly by Copy and Save so that assigning a new GUID does not trigger the
        /// setter's reload.
        /// </summary>
        private string m_ID;
        public event EventHandler InfoFileOpened;
        public event EventHandler Searched;

        /// <summary>
        /// A non-null value shows the second Save button. Null hides and closes the help panel.
        /// Every assignment, including one with an unchanged value, calls Load.
        /// </summary>
        public string ID
        {
            get { return m_ID; }
            set
            {
                m_ID = value;
                if( value != null)
                    mnuSaveInfoFile2.Visible = true;
                else
                {
                    this.pnlHelp.Visible = false;
                    this.pnlHelp.Closed = true;
                }
                Load();
            }
        }

        /// <summary>
        /// True relabels the export button and shows the help panel. False only stores the flag and
        /// leaves the label and panel as they were.
        /// </summary>
        public bool isUserInfo
        {
            get { return m_isUserInfo; }
            set
            {
                m_isUserInfo = value;
                if (value)
                {
                    this.mnuSaveInfoFile.Text = "Save User Info";
                    this.pnlHelp.Visible = true;
                }
            }
        }


        /// <summary>
        /// The title shows while the top panel is not closed.
        /// </summary>
        public bool ShowTitle
        {
            get { return !this.pnlTop.Closed; }
            set { this.pnlTop.Closed = !value; }
        }
        public string Title
        {
            get { return this.pnlTop.Text; }
            set { this.pnlTop.Text = value; }
        }
        bool m_isUserInfo = false;
        private string m_Title;
        /// <summary>
        /// Goes through the FileName setter, so a missing User.ixml clears the view rather than
        /// raising an error.
        /// </summary>
        public void LoadUserData()
        {
            string file = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\User.ixml";
            this.FileName = file;
        }

        public AnswerFile()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Null before any assignment and "" after Clear. SaveAnswerFile treats both as having no
        /// file.
        /// </summary>
        private string m_FileName;

        /// <summary>
        /// The print document prints the grid hierarchically. Columns set to PrintMode Never are
        /// left out.
        /// </summary>
        public void Print()
        {
            var pd = new PrintPreview();
            pd.Show(gridPrintPreview, this.ParentForm);
        }

        /// <summary>
        /// A right-button press starts a drag that carries FileName as its data.
        /// </summary>
        private void grdAnswerFile_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.Button == MouseButtons.Right)
                {
                    grdAnswerFile.DoDragDrop(FileName, DragDropEffects.Move | DragDropEffects.Copy);
                }
            }
            catch { }
        }
        /// <summary>
        /// Selecting the node here, before NodeMouseClick fires, makes the clicked node the
        /// SelectedNode that LoadAnswerFileGrid checks.
        /// </summary>
        private void tvAnswerFile_MouseDown(object sender, MouseEventArgs e)
        {
            tvAnswerFile.SelectedNode = tvAnswerFile.GetNodeAt(e.X, e.Y);
        }
        private void btnDelete_Click(object sender, EventArgs e)
        {
            Delete();
        }

        /// <summary>
        /// A handler must be attached to Searched, because the event is raised without a null
        /// check.
        /// </summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            Searched(new object(), new EventArgs());
        }
        /// <summary>
        /// Adds a column to the "File" table and reloads it. An empty entry cancels. A duplicate
        /// name throws, and the exception goes to the handler.
        /// </summary>
        private void mnuAddField_Click(object sender, EventArgs e)
        {
            try
            {
                var ib = new SytaZo.Controls.InputBox("Field Name");
                string field = ib.ShowInputBox("Column Name", "Enter the name for the new field Name.", "FieldName");
                if (field == "")
                    return;
                Info.Tables["File"].Columns.Add(field);


                LoadAnswerFileGrid("File");

            }
            catch (Exception ex) { ExceptionHandler.HandleException(ex, false); }
        }

        private void mnuExportAsInfo_Click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Removes the current column from the table the grid is showing, but always reloads "File"
        /// afterwards. With no current column, the exception goes to the handler.
        /// </summary>
        private void btnDeleteField_Click(object sender, EventArgs e)
        {
            try
            {
                string field = grdAnswerFile.CurrentColumn.Key;
                Info.Tables[grdAnswerFile.CurrentTable.Key].Columns.Remove(field);
                LoadAnswerFileGrid("File");
            }
            catch (Exception ex) { ExceptionHandler.HandleException(ex, false); }
        }
        /// <summary>
        /// The column is renamed in the DataSet, not only in the grid. The view then reloads
        /// "File".
        /// </summary>
        private void btnRenameField_Click(object sender, EventArgs e)
        {
            try
            {
                if (grdAnswerFile.CurrentColumn != null)
                {
                    var ib = new SytaZo.Controls.InputBox("Field Name");
                    string field = ib.ShowInputBox("Column Name", "Enter the new name for the field.", grdAnswerFile.CurrentColumn.Key);
                    if (field != "")
                    {
                        Info.Tables[grdAnswerFile.CurrentTable.Key].Columns[grdAnswerFile.CurrentColumn.Key].ColumnName = field;
                        LoadAnswerFileGrid("File");
                    }
                }
            }
            catch (Exception ex) { ExceptionHandler.HandleException(ex, false); }
        }
        /// <summary>
        /// Exceptions rethrown by Save leave this click handler unhandled.
        /// </summary>
        private void btnSaveInfoFile_Click(object sender, EventArgs e)
        {
            Save();
        }

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Disposes the designer's component container, which holds the image list and the panel
        /// manager.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Info starts as a case-sensitive DataSet with a single "File" table. The image key names
        /// here match the keys used by the tree code. The save and field toolbar items start
        /// disabled until SetMenuItems enables them.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AnswerFile));
            Janus.Windows.GridEX.GridEXLayout grdAnswerFile_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
            this.Info = new System.Data.DataSet();
            this.tblFile = new System.Data.DataTable();
            this.tvAnswerFile = new System.Windows.Forms.TreeView();
            this.imgList = new System.Windows.Forms.ImageList(this.components);
            this.pnlMgrMain = new Janus.Windows.UI.Dock.UIPanelManager(this.components);
            this.pnlHelp = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlHelpContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.lblUserInfo = new System.Windows.Forms.Label();
            this.pnlTop = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlTopContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.pnlTables = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlTablesContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.pnlTable = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlTableContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.btnSaveAs = new Janus.Windows.EditControls.UIButton();
            this.btnAddField = new Janus.Windows.EditControls.UIButton();
            this.btnSearch = new Janus.Windows.EditControls.UIButton();
            this.btnOpen = new Janus.Windows.EditControls.UIButton();
            this.btnDelete = new Janus.Windows.EditControls.UIButton();
            this.grdAnswerFile = new Janus.Windows.GridEX.GridEX();
            this.gridPrintPreview = new Janus.Windows.GridEX.GridEXPrintDocument();
            this.chkCardView = new System.Windows.Forms.CheckBox();
            this.tsMain = new System.Windows.Forms.ToolStrip();
            this.mnuSaveInfoFile2 = new System.Windows.Forms.ToolStripButton();
            this.mnuSaveInfoFile = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAddField = new System.Windows.Forms.ToolStripButton();
            this.mnuDeleteField = new System.Windows.Forms.ToolStripButton();
            this.mnuRenameField = new System.Windows.Forms.ToolStripButton();
            ((System.ComponentModel.ISupportInitialize)(this.Info)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlMgrMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlHelp)).BeginInit();
            this.pnlHelp.SuspendLayout();
            this.pnlHelpContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlTop)).BeginInit();
            this.pnlTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlTables)).BeginInit();
            this.pnlTables.SuspendLayout();
            this.pnlTablesContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlTable)).BeginInit();
            this.pnlTable.SuspendLayout();
            this.pnlTableContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdAnswerFile)).BeginInit();
            this.tsMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // Info
            // 
            this.Info.CaseSensitive = true;
            this.Info.DataSetName = "File";
            this.Info.Tables.AddRange(new System.Data.DataTable[] {
            this.tblFile});
            // 
            // tblFile
            // 
            this.tblFile.TableName = "File";
            // 
            // tvAnswerFile
            // 
            this.tvAnswerFile.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.tvAnswerFile.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvAnswerFile.ImageIndex = 0;
            this.tvAnswerFile.ImageList = this.imgList;
            this.tvAnswerFile.Location = new System.Drawing.Point(0, 0);
            this.tvAnswerFile.Name = "tvAnswerFile";
            this.tvAnswerFile.SelectedImageIndex = 0;
            this.tvAnswerFile.Size = new System.Drawing.Size(129, 319);
            this.tvAnswerFile.TabIndex = 1;
            this.tvAnswerFile.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tvAnswerFile_MouseDown);
            this.tvAnswerFile.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvAnswerFile_NodeMouseClick);
            // 
            // imgList
            // 
            this.imgList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgList.ImageStream")));
            this.imgList.TransparentColor = System.Drawing.Color.Magenta;
            this.imgList.Images.SetKeyName(0, "Table");
            this.imgList.Images.SetKeyName(1, "TableSelected");
            this.imgList.Images.SetKeyName(2, "Repeat");
            this.imgList.Images.SetKeyName(3, "AnswerFile");
            // 
            // pnlMgrMain
            // 
            this.pnlMgrMain.ContainerControl = this;
            this.pnlMgrMain.SettingsKey = "AnswerFile.pnlMgrMain";
            this.pnlMgrMain.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2007;
            this.pnlHelp.Id = new System.Guid("67d55800-91af-483b-969f-20801ffdded3");
            this.pnlMgrMain.Panels.Add(this.pnlHelp);
            this.pnlTop.Id = new System.Guid("3b7aa716-e0b0-42de-b845-09e886eb1bae");
            this.pnlMgrMain.Panels.Add(this.pnlTop);
            this.pnlTables.Id = new System.Guid("45832286-35ca-41df-ad37-a162b5caac4c");
            this.pnlMgrMain.Panels.Add(this.pnlTables);
            this.pnlTable.Id = new System.Guid("638d72e6-d87c-4a3d-85e6-4270aa42dc1f");
            this.pnlMgrMain.Panels.Add(this.pnlTable);
            // 
            // Design Time Panel Info
            // 
            this.pnlMgrMain.BeginPanelInfo();
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("67d55800-91af-483b-969f-20801ffdded3"), Janus.Windows.UI.Dock.PanelDockStyle.Bottom, new System.Drawing.Size(697, 82), true);
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("3b7aa716-e0b0-42de-b845-09e886eb1bae"), Janus.Windows.UI.Dock.PanelDockStyle.Top, new System.Drawing.Size(697, 30), true);
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("45832286-35ca-41df-ad37-a162b5caac4c"), Janus.Windows.UI.Dock.PanelDockStyle.Left, new System.Drawing.Size(135, 321), true);
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("638d72e6-d87c-4a3d-85e6-4270aa42dc1f"), Janus.Windows.UI.Dock.PanelDockStyle.Fill, new System.Drawing.Size(562, 321), true);
            this.pnlMgrMain.AddFloatingPanelInfo(new System.Guid("45832286-35ca-41df-ad37-a162b5caac4c"), new System.Drawing.Point(-1, -1), new System.Drawing.Size(-1, -1), false);
            this.pnlMgrMain.AddFloatingPanelInfo(new System.Guid("638d72e6-d87c-4a3d-85e6-4270aa42dc1f"), new System.Drawing.Point(-1, -1), new System.Drawing.Size(-1, -1), false);
            this.pnlMgrMain.AddFloatingPanelInfo(new System.Guid("3b7aa716-e0b0-42de-b845-09e886eb1bae"), new System.Drawing.Point(-1, -1), new System.Drawing.Size(-1, -1), false);
            this.pnlMgrMain.AddFloatingPanelInfo(new System.Guid("67d55800-91af-483b-969f-20801ffdded3"), new System.Drawing.Point(459, 478), new System.Drawing.Size(200, 200), false);
            this.pnlMgrMain.EndPanelInfo();
            // 
            // pnlHelp
            // 
            this.pnlHelp.AllowPanelDrag = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlHelp.AllowPanelDrop = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlHelp.AutoHideButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlHelp.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlHelp.FloatingLocation = new System.Drawing.Point(459, 478);
            this.pnlHelp.Image = ((System.Drawing.Image)(resources.GetObject("pnlHelp.Image")));
            this.pnlHelp.InnerContainer = this.pnlHelpContainer;
            this.pnlHelp.Location = new System.Drawing.Point(3, 379);
            this.pnlHelp.Name = "pnlHelp";
            this.pnlHelp.Size = new System.Drawing.Size(697, 82);
            this.pnlHelp.TabIndex = 4;
            this.pnlHelp.Text = "About User Data";
            this.pnlHelp.Visible = false;
            // 
            // pnlHelpContainer
            // 
            this.pnlHelpContainer.Controls.Add(this.lblUserInfo);
            this.pnlHelpContainer.Location = new System.Drawing.Point(1, 27);
            this.pnlHelpContainer.Name = "pnlHelpContainer";
            this.pnlHelpContainer.Padding = new System.Windows.Forms.Padding(5, 4, 5, 4);
            this.pnlHelpContainer.Size = new System.Drawing.Size(695, 54);
            this.pnlHelpContainer.TabIndex = 0;
            // 
            // lblUserInfo
            // 
            this.lblUserInfo.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.lblUserInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblUserInfo.Location = new System.Drawing.Point(5, 4);
            this.lblUserInfo.Name = "lblUserInfo";
            this.lblUserInfo.Size = new System.Drawing.Size(685, 46);
            this.lblUserInfo.TabIndex = 0;
            this.lblUserInfo.Text = resources.GetString("lblUserInfo.Text");
            // 
            // pnlTop
            // 
            this.pnlTop.ActiveCaptionMode = Janus.Windows.UI.Dock.ActiveCaptionMode.Never;
            this.pnlTop.AllowPanelDrag = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.AllowPanelDrop = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.AllowResize = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.AutoHideButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.CaptionFormatStyle.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold);
            this.pnlTop.CaptionFormatStyle.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(192)))));
            this.pnlTop.CaptionHeight = 35;
            this.pnlTop.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.InnerContainer = this.pnlTopContainer;
            this.pnlTop.Location = new System.Drawing.Point(3, 28);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(697, 30);
            this.pnlTop.TabIndex = 4;
            this.pnlTop.Text = "InfoFile";
            // 
            // pnlTopContainer
            // 
            this.pnlTopContainer.Location = new System.Drawing.Point(1, 35);
            this.pnlTopContainer.Name = "pnlTopContainer";
            this.pnlTopContainer.Size = new System.Drawing.Size(695, 0);
            this.pnlTopContainer.TabIndex = 0;
            // 
            // pnlTables
            // 
            this.pnlTables.CaptionFormatStyle.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.pnlTables.CaptionStyle = Janus.Windows.UI.Dock.PanelCaptionStyle.Dark;
            this.pnlTables.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTables.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTables.InnerContainer = this.pnlTablesContainer;
            this.pnlTables.Location = new System.Drawing.Point(3, 58);
            this.pnlTables.Name = "pnlTables";
            this.pnlTables.Size = new System.Drawing.Size(135, 321);
            this.pnlTables.TabIndex = 4;
            this.pnlTables.Text = "AnswerFile";
            // 
            // pnlTablesContainer
            // 
            this.pnlTablesContainer.Controls.Add(this.tvAnswerFile);
            this.pnlTablesContainer.Location = new System.Drawing.Point(1, 1);
            this.pnlTablesContainer.Name = "pnlTablesContainer";
            this.pnlTablesContainer.Size = new System.Drawing.Size(129, 319);
            this.pnlTablesContainer.TabIndex = 0;
            // 
            // pnlTable
            // 
            this.pnlTable.AutoHideButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTable.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTable.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTable.InnerContainer = this.pnlTableContainer;
            this.pnlTable.Location = new System.Drawing.Point(138, 58);
            this.pnlTable.Name = "pnlTable";
            this.pnlTable.Size = new System.Drawing.Size(562, 321);
            this.pnlTable.TabIndex = 4;
            this.pnlTable.Text = "Table Name";
            // 
            // pnlTableContainer
            // 
            this.pnlTableContainer.Controls.Add(this.btnSaveAs);
            this.pnlTableContainer.Controls.Add(this.btnAddField);
            this.pnlTableContainer.Controls.Add(this.btnSearch);
            this.pnlTableContainer.Controls.Add(this.btnOpen);
            this.pnlTableContainer.Controls.Add(this.btnDelete);
            this.pnlTableContainer.Controls.Add(this.grdAnswerFile);
            this.pnlTableContainer.Location = new System.Drawing.Point(1, 1);
            this.pnlTableContainer.Name = "pnlTableContainer";
            this.pnlTableContainer.Size = new System.Drawing.Size(560, 319);
            this.pnlTableContainer.TabIndex = 0;
            // 
            // btnSaveAs
            // 
            this.btnSaveAs.Image = global::SytaZo.File.Answer.Properties.Resources.saveHS;
            this.btnSaveAs.Location = new System.Drawing.Point(11, 58);
            this.btnSaveAs.Name = "btnSaveAs";
            this.btnSaveAs.Size = new System.Drawing.Size(105, 24);
            this.btnSaveAs.TabIndex = 11;
            this.btnSaveAs.Text = "Save";
            this.btnSaveAs.Visible = false;
            this.btnSaveAs.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
            // 
            // btnAddField
            // 
            this.btnAddField.Location = new System.Drawing.Point(122, 58);
            this.btnAddField.Name = "btnAddField";
            this.btnAddField.Size = new System.Drawing.Size(105, 24);
            this.btnAddField.TabIndex = 13;
            this.btnAddField.Text = "Add Field";
            this.btnAddField.Visible = false;
            this.btnAddField.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
            // 
            // btnSearch
            // 
            this.btnSearch.Image = global::SytaZo.File.Answer.Properties.Resources.FindHS;
            this.btnSearch.Location = new System.Drawing.Point(233, 58);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(105, 24);
            this.btnSearch.TabIndex = 13;
            this.btnSearch.Text = "Search";
            this.btnSearch.Visible = false;
            this.btnSearch.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // btnOpen
            // 
            this.btnOpen.Location = new System.Drawing.Point(441, 58);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(105, 24);
            this.btnOpen.TabIndex = 12;
            this.btnOpen.Text = "Open";
            this.btnOpen.Visible = false;
            this.btnOpen.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new System.Drawing.Point(344, 58);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(91, 24);
            this.btnDelete.TabIndex = 10;
            this.btnDelete.Text = "Delete";
            this.btnDelete.Visible = false;
            this.btnDelete.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // grdAnswerFile
            // 
            this.grdAnswerFile.AllowAddNew = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdAnswerFile.AllowChildTableGroups = true;
            this.grdAnswerFile.AutoEdit = true;
            this.grdAnswerFile.BorderStyle = Janus.Windows.GridEX.BorderStyle.None;
            this.grdAnswerFile.CardCaptionFormatStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(227)))), ((int)(((byte)(239)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardCaptionFormatStyle.BackColorGradient = System.Drawing.Color.FromArgb(((int)(((byte)(177)))), ((int)(((byte)(211)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardCaptionFormatStyle.Blend = 0F;
            this.grdAnswerFile.CardCaptionFormatStyle.BlendGradient = 0.3F;
            this.grdAnswerFile.CardColumnHeaderFormatStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(227)))), ((int)(((byte)(239)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardColumnHeaderFormatStyle.BackColorGradient = System.Drawing.Color.FromArgb(((int)(((byte)(177)))), ((int)(((byte)(211)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardViewGridlines = Janus.Windows.GridEX.CardViewGridlines.FieldsOnly;
            this.grdAnswerFile.CardWidth = 536;
            this.grdAnswerFile.CenterSingleCard = false;
            this.grdAnswerFile.ControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular;
            this.grdAnswerFile.DataSource = this.Info;
            grdAnswerFile_DesignTimeLayout.LayoutString = "<GridEXLayoutData><RootTable><Caption>File</Caption><GroupCondition /></RootTable></GridEXLayoutData>";
            this.grdAnswerFile.DesignTimeLayout = grdAnswerFile_DesignTimeLayout;
            this.grdAnswerFile.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdAnswerFile.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic;
            this.grdAnswerFile.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown;
            this.grdAnswerFile.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.grdAnswerFile.GroupRowVisualStyle = Janus.Windows.GridEX.GroupRowVisualStyle.Outlook2003;
            this.grdAnswerFile.Location = new System.Drawing.Point(0, 0);
            this.grdAnswerFile.Name = "grdAnswerFile";
            this.grdAnswerFile.RowHeaders = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdAnswerFile.SettingsKey = "AnswerFile.grdAnswerFile";
            this.grdAnswerFile.Size = new System.Drawing.Size(560, 319);
            this.grdAnswerFile.TabIndex = 1;
            this.grdAnswerFile.UseCompatibleTextRendering = true;
            this.grdAnswerFile.UseGroupRowSelector = true;
            this.grdAnswerFile.View = Janus.Windows.GridEX.View.CardView;
            this.grdAnswerFile.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
            this.grdAnswerFile.WatermarkImage.Alpha = 90;
            this.grdAnswerFile.WatermarkImage.Image = ((System.Drawing.Image)(resources.GetObject("grdAnswerFile.WatermarkImage.Image")));
            this.grdAnswerFile.CellEdited += new Janus.Windows.GridEX.ColumnActionEventHandler(this.grdAnswerFile_CellEdited);
            this.grdAnswerFile.LoadingRow += new Janus.Windows.GridEX.RowLoadEventHandler(this.grdAnswerFile_LoadingRow);
            this.grdAnswerFile.MouseDown += new System.Windows.Forms.MouseEventHandler(this.grdAnswerFile_MouseDown);
            // 
            // gridPrintPreview
            // 
            this.gridPrintPreview.GridEX = this.grdAnswerFile;
            this.gridPrintPreview.PrintHierarchical = true;
            // 
            // chkCardView
            // 
            this.chkCardView.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.chkCardView.AutoSize = true;
            this.chkCardView.BackColor = System.Drawing.Color.Transparent;
            this.chkCardView.Checked = true;
            this.chkCardView.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCardView.Location = new System.Drawing.Point(614, 5);
            this.chkCardView.Name = "chkCardView";
            this.chkCardView.Size = new System.Drawing.Size(85, 17);
            this.chkCardView.TabIndex = 5;
            this.chkCardView.Text = "Card View";
            this.chkCardView.UseVisualStyleBackColor = false;
            this.chkCardView.Visible = false;
            this.chkCardView.CheckedChanged += new System.EventHandler(this.chkCardView_CheckedChanged);
            // 
            // tsMain
            // 
            this.tsMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSaveInfoFile2,
            this.mnuSaveInfoFile,
            this.toolStripSeparator1,
            this.mnuAddField,
            this.mnuDeleteField,
            this.mnuRenameField});
            this.tsMain.Location = new System.Drawing.Point(0, 0);
            this.tsMain.Name = "tsMain";
            this.tsMain.Size = new System.Drawing.Size(703, 25);
            this.tsMain.TabIndex = 6;
            this.tsMain.Text = "toolStrip1";
            // 
            // mnuSaveInfoFile2
            // 
            this.mnuSaveInfoFile2.Enabled = false;
            this.mnuSaveInfoFile2.Image = global::SytaZo.File.Answer.Properties.Resources.saveHS;
            this.mnuSaveInfoFile2.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuSaveInfoFile2.Name = "mnuSaveInfoFile2";
            this.mnuSaveInfoFile2.Size = new System.Drawing.Size(51, 22);
            this.mnuSaveInfoFile2.Text = "Save";
            this.mnuSaveInfoFile2.ToolTipText = "Save Info File";
            this.mnuSaveInfoFile2.Visible = false;
            this.mnuSaveInfoFile2.Click += new System.EventHandler(this.btnSaveInfoFile_Click);
            // 
            // mnuSaveInfoFile
            // 
            this.mnuSaveInfoFile.Enabled = false;
            this.mnuSaveInfoFile.Image = global::SytaZo.File.Answer.Properties.Resources.saveHS;
            this.mnuSaveInfoFile.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuSaveInfoFile.Name = "mnuSaveInfoFile";
            this.mnuSaveInfoFile.Size = new System.Drawing.Size(122, 22);
            this.mnuSaveInfoFile.Text = "Export as XML File";
            this.mnuSaveInfoFile.ToolTipText = "Export to XML File";
            this.mnuSaveInfoFile.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // mnuAddField
            // 
            this.mnuAddField.Enabled = false;
            this.mnuAddField.Image = global::SytaZo.File.Answer.Properties.Resources.Annotation_New;
            this.mnuAddField.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuAddField.Name = "mnuAddField";
            this.mnuAddField.Size = new System.Drawing.Size(77, 22);
            this.mnuAddField.Text = "Add Field";
            this.mnuAddField.Click += new System.EventHandler(this.mnuAddField_Click);
            // 
            // mnuDeleteField
            // 
            this.mnuDeleteField.Enabled = false;
            this.mnuDeleteField.Image = global::SytaZo.File.Answer.Properties.Resources.delete;
            this.mnuDeleteField.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuDeleteField.Name = "mnuDeleteField";
            this.mnuDeleteField.Size = new System.Drawing.Size(88, 22);
            this.mnuDeleteField.Text = "Delete Field";
            this.mnuDeleteField.Click += new System.EventHandler(this.btnDeleteField_Click);
            // 
            // mnuRenameField
            // 
            this.mnuRenameField.Enabled = false;
            this.mnuRenameField.Image = ((System.Drawing.Image)(resources.GetObject("mnuRenameField.Image")));
            this.mnuRenameField.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnuRenameField.Name = "mnuRenameField";
            this.mnuRenameField.Size = new System.Drawing.Size(98, 22);
            this.mnuRenameField.Text = "Rename Field";
            this.mnuRenameField.Click += new System.EventHandler(this.btnRenameField_Click);
            // 
            // AnswerFile
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkCardView);
            this.Controls.Add(this.pnlTable);
            this.Controls.Add(this.pnlTables);
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.pnlHelp);
            this.Controls.Add(this.tsMain);
            this.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "AnswerFile";
            this.Size = new System.Drawing.Size(703, 464);
            ((System.ComponentModel.ISupportInitialize)(this.Info)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblFile)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlMgrMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlHelp)).EndInit();
            this.pnlHelp.ResumeLayout(false);
            this.pnlHelpContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pnlTop)).EndInit();
            this.pnlTop.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pnlTables)).EndInit();
            this.pnlTables.ResumeLayout(false);
            this.pnlTablesContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pnlTable)).EndInit();
            this.pnlTable.ResumeLayout(false);
            this.pnlTableContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdAnswerFile)).EndInit();
            this.tsMain.ResumeLayout(false);
            this.tsMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TreeView tvAnswerFile;
        private System.Windows.Forms.ImageList imgList;
        private Janus.Windows.UI.Dock.UIPanelManager pnlMgrMain;
        private Janus.Windows.UI.Dock.UIPanel pnlTable;
        private Janus.Windows.UI.Dock.UIPanelInnerContainer pnlTableContainer;
        private Janus.Windows.UI.Dock.UIPanel pnlTables;
        private Janus.Windows.UI.Dock.UIPanelInnerContainer pnlTablesContainer;
        private Janus.Windows.UI.Dock.UIPanel pnlTop;
        private Janus.Windows.UI.Dock.UIPanelInnerContainer pnlTopContainer;
        private Janus.Windows.GridEX.GridEXPrintDocument gridPrintPreview;
        /// <summary>
        /// The designer's "File" table. It stops belonging to Info once ReadXML or the FileName
        /// setter replaces the DataSet.
        /// </summary>
        private System.Data.DataTable tblFile;
        private System.Windows.Forms.CheckBox chkCardView;
        public Janus.Windows.GridEX.GridEX grdAnswerFile;
        private System.Windows.Forms.ToolStrip tsMain;
        /// <summary>
        /// Replaced, not refilled, by ReadXML and the FileName setter. Callers holding the previous
        /// DataSet keep the old one.
        /// </summary>
        public System.Data.DataSet Info;
        private Janus.Windows.EditControls.UIButton btnDelete;
        public Janus.Windows.EditControls.UIButton btnOpen;
        public Janus.Windows.EditControls.UIButton btnSearch;
        public Janus.Windows.EditControls.UIButton btnSaveAs;
        public Janus.Windows.EditControls.UIButton btnAddField;
        private System.Windows.Forms.ToolStripButton mnuAddField;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton mnuDeleteField;
        private System.Windows.Forms.ToolStripButton mnuRenameField;
        /// <summary>
        /// Shown by the ID setter when a non-null ID is assigned, and bound to Save().
        /// </summary>
        public System.Windows.Forms.ToolStripButton mnuSaveInfoFile2;
        /// <summary>
        /// Bound to btnSave_Click, which exports to a file. isUserInfo changes its caption.
        /// </summary>
        public System.Windows.Forms.ToolStripButton mnuSaveInfoFile;
        private Janus.Windows.UI.Dock.UIPanel pnlHelp;
        private Janus.Windows.UI.Dock.UIPanelInnerContainer pnlHelpContainer;
        private System.Windows.Forms.Label lblUserInfo;
    }
}
