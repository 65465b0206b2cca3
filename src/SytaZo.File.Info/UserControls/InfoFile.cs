/*
 * Loads an XML document into a DataSet and shows it two ways: a tree with a root node for the
 * "File" table and one child node per other table, and a card-view grid bound to the chosen table.
 * Load clears both views, then ReadXML parses the text into a new Info DataSet, binds the grid to
 * "File" and rebuilds the tree. A click on a tree node rebinds the grid to the table named in that
 * node's Tag, through the same binding routine used on load. Both views read Info, so it must be
 * replaced before either is refreshed.
 */
namespace SytaZo.File.Info.UserControls
{
    using Janus.Windows.GridEX;
    using Janus.Windows.UI.Dock;
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.IO;
    using System.Resources;
    using System.Windows.Forms;
    using System.Xml;

    /// <summary>
    /// Shows a saved answer file, read from XML, as a tree of its tables and a card-view grid of
    /// the chosen table's records.
    /// </summary>
    public class InfoFile : UserControl
    {
        private GridEXPrintDocument gridPrintPreview;
        /// <summary>
        /// Replaced by a new DataSet on each non-empty ReadXML. The grid binds to it, and the tree
        /// lists its table names.
        /// </summary>
        public DataSet Info;
        /// <summary>
        /// Belongs only to the designer-built DataSet. Once ReadXML swaps Info, nothing here refers
        /// to it.
        /// </summary>
        private DataTable tblFile;
        private UIPanelManager pnlMgrMain;
        private ImageList imgList;
        private UIPanel pnlTable;
        private UIPanelInnerContainer pnlTableContainer;
        private UIPanel pnlTables;
        private UIPanelInnerContainer pnlTablesContainer;
        private UIPanel pnlTop;
        private UIPanelInnerContainer pnlTopContainer;
        private UIPanel pnlHelp;
        private UIPanelInnerContainer pnlHelpContainer;
        private Label lblUserInfo;
        private TreeView tvAnswerFile;
        public  GridEX  grdAnswerFile;

        public  DataRow InfoData;

        /// <summary>
        /// The components container owns the panel manager and image list, because both were
        /// created with it. Disposing it releases them along with the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if ((disposing && (this.components != null))) this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each AddDockPanelInfo entry matches a panel by the Id set just above it: help is docked
        /// at the bottom, the title at the top, the table tree on the left and the grid fills the
        /// rest. The help and title panels start closed. Every BeginInit and SuspendLayout here is
        /// paired with an EndInit or ResumeLayout at the end.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Janus.Windows.GridEX.GridEXLayout layout1 = new Janus.Windows.GridEX.GridEXLayout();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InfoFile));
            this.gridPrintPreview = new Janus.Windows.GridEX.GridEXPrintDocument();
            this.Info = new System.Data.DataSet();
            this.tblFile = new System.Data.DataTable();
            this.pnlMgrMain = new Janus.Windows.UI.Dock.UIPanelManager(this.components);
            this.pnlHelp = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlHelpContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.lblUserInfo = new System.Windows.Forms.Label();
            this.pnlTop = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlTopContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.pnlTables = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlTablesContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.tvAnswerFile = new System.Windows.Forms.TreeView();
            this.imgList = new System.Windows.Forms.ImageList(this.components);
            this.pnlTable = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlTableContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.grdAnswerFile = new Janus.Windows.GridEX.GridEX();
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
            this.SuspendLayout();
            //
            // gridPrintPreview
            //
            this.gridPrintPreview.PrintHierarchical = true;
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
            // pnlMgrMain
            //
            this.pnlMgrMain.ContainerControl = this;
            this.pnlMgrMain.SettingsKey = "AnswerFile.pnlMgrMain";
            this.pnlMgrMain.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003;
            this.pnlHelp.Id = new System.Guid("67d55800-91af-483b-969f-20801ffdded3");
            this.pnlMgrMain.Panels.Add(this.pnlHelp);
            this.pnlTop.Id = new System.Guid("3b7aa716-e0b0-42de-b845-09e886eb1bae");
            this.pnlMgrMain.Panels.Add(this.pnlTop);
            this.pnlTables.Id = new System.Guid("45832286-35ca-41df-ad37-a162b5caac4c");
            this.pnlMgrMain.Panels.Add(this.pnlTables);
            this.pnlTable.Id = new System.Guid("638d72e6-d87c-4a3d-85e6-4270aa42dc1f");
            this.pnlMgrMain.Panels.Add(this.pnlTable); 
            this.pnlMgrMain.BeginPanelInfo();
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("67d55800-91af-483b-969f-20801ffdded3"), Janus.Windows.UI.Dock.PanelDockStyle.Bottom, new System.Drawing.Size(652, 82), true);
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("3b7aa716-e0b0-42de-b845-09e886eb1bae"), Janus.Windows.UI.Dock.PanelDockStyle.Top, new System.Drawing.Size(652, 30), true);
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("45832286-35ca-41df-ad37-a162b5caac4c"), Janus.Windows.UI.Dock.PanelDockStyle.Left, new System.Drawing.Size(135, 412), true);
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("638d72e6-d87c-4a3d-85e6-4270aa42dc1f"), Janus.Windows.UI.Dock.PanelDockStyle.Fill, new System.Drawing.Size(517, 412), true);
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
            this.pnlHelp.Closed = true;
            this.pnlHelp.FloatingLocation = new System.Drawing.Point(459, 478);
            this.pnlHelp.Image = ((System.Drawing.Image)(resources.GetObject("pnlHelp.Image")));
            this.pnlHelp.InnerContainer = this.pnlHelpContainer;
            this.pnlHelp.Location = new System.Drawing.Point(3, 333);
            this.pnlHelp.Name = "pnlHelp";
            this.pnlHelp.Size = new System.Drawing.Size(652, 82);
            this.pnlHelp.TabIndex = 8;
            this.pnlHelp.Text = "About User Data";
            //
            // pnlHelpContainer
            //
            this.pnlHelpContainer.Controls.Add(this.lblUserInfo);
            this.pnlHelpContainer.Location = new System.Drawing.Point(0, 0);
            this.pnlHelpContainer.Name = "pnlHelpContainer";
            this.pnlHelpContainer.Size = new System.Drawing.Size(652, 82);
            this.pnlHelpContainer.TabIndex = 0;
            //
            // lblUserInfo
            //
            this.lblUserInfo.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.lblUserInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblUserInfo.Location = new System.Drawing.Point(0, 0);
            this.lblUserInfo.Name = "lblUserInfo";
            this.lblUserInfo.Size = new System.Drawing.Size(652, 82);
            this.lblUserInfo.TabIndex = 1;
            this.lblUserInfo.Text = resources.GetString("lblUserInfo.Text");
            //
            // pnlTop
            //
            this.pnlTop.ActiveCaptionMode = Janus.Windows.UI.Dock.ActiveCaptionMode.Panel;
            this.pnlTop.AllowPanelDrag = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.AllowPanelDrop = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.AllowResize = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.AutoHideButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.CaptionFormatStyle.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold);
            this.pnlTop.CaptionFormatStyle.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(192)))));
            this.pnlTop.CaptionHeight = 35;
            this.pnlTop.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTop.Closed = true;
            this.pnlTop.InnerContainer = this.pnlTopContainer;
            this.pnlTop.Location = new System.Drawing.Point(3, 3);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(652, 30);
            this.pnlTop.TabIndex = 9;
            this.pnlTop.Text = "InfoFile";
            //
            // pnlTopContainer
            //
            this.pnlTopContainer.Location = new System.Drawing.Point(0, 0);
            this.pnlTopContainer.Name = "pnlTopContainer";
            this.pnlTopContainer.Size = new System.Drawing.Size(652, 30);
            this.pnlTopContainer.TabIndex = 0;
            //
            // pnlTables
            //
            this.pnlTables.CaptionFormatStyle.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.pnlTables.CaptionStyle = Janus.Windows.UI.Dock.PanelCaptionStyle.Light;
            this.pnlTables.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTables.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTables.InnerContainer = this.pnlTablesContainer;
            this.pnlTables.Location = new System.Drawing.Point(3, 3);
            this.pnlTables.Name = "pnlTables";
            this.pnlTables.Size = new System.Drawing.Size(135, 412);
            this.pnlTables.TabIndex = 10;
            this.pnlTables.Text = "AnswerFile";
            //
            // pnlTablesContainer
            //
            this.pnlTablesContainer.Controls.Add(this.tvAnswerFile);
            this.pnlTablesContainer.Location = new System.Drawing.Point(1, 1);
            this.pnlTablesContainer.Name = "pnlTablesContainer";
            this.pnlTablesContainer.Size = new System.Drawing.Size(129, 410);
            this.pnlTablesContainer.TabIndex = 0;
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
            this.tvAnswerFile.Size = new System.Drawing.Size(129, 410);
            this.tvAnswerFile.TabIndex = 2;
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
            // pnlTable
            //
            this.pnlTable.AutoHideButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTable.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTable.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlTable.InnerContainer = this.pnlTableContainer;
            this.pnlTable.Location = new System.Drawing.Point(138, 3);
            this.pnlTable.Name = "pnlTable";
            this.pnlTable.Size = new System.Drawing.Size(517, 412);
            this.pnlTable.TabIndex = 11;
            this.pnlTable.Text = "Table Name";
            //
            // pnlTableContainer
            //
            this.pnlTableContainer.Controls.Add(this.grdAnswerFile);
            this.pnlTableContainer.Location = new System.Drawing.Point(1, 1);
            this.pnlTableContainer.Name = "pnlTableContainer";
            this.pnlTableContainer.Size = new System.Drawing.Size(515, 410);
            this.pnlTableContainer.TabIndex = 0;
            //
            // grdAnswerFile
            //
            this.grdAnswerFile.AllowChildTableGroups = true;
            this.grdAnswerFile.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.False;
            this.grdAnswerFile.AutoEdit = true;
            this.grdAnswerFile.BorderStyle = Janus.Windows.GridEX.BorderStyle.None;
            this.grdAnswerFile.CardCaptionFormatStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(227)))), ((int)(((byte)(239)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardCaptionFormatStyle.BackColorGradient = System.Drawing.Color.FromArgb(((int)(((byte)(177)))), ((int)(((byte)(211)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardCaptionFormatStyle.Blend = 0F;
            this.grdAnswerFile.CardCaptionFormatStyle.BlendGradient = 0.3F;
            this.grdAnswerFile.CardColumnHeaderFormatStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(227)))), ((int)(((byte)(239)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardColumnHeaderFormatStyle.BackColorGradient = System.Drawing.Color.FromArgb(((int)(((byte)(177)))), ((int)(((byte)(211)))), ((int)(((byte)(255)))));
            this.grdAnswerFile.CardViewGridlines = Janus.Windows.GridEX.CardViewGridlines.Both;
            this.grdAnswerFile.CardWidth = 491;
            this.grdAnswerFile.CenterSingleCard = false;
            this.grdAnswerFile.ControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular;
            this.grdAnswerFile.DataSource = this.Info;
            layout1.LayoutString = "<GridEXLayoutData><RootTable><Caption>File</Caption><GroupCondition /></RootTable><" +
                "/GridEXLayoutData>";
            this.grdAnswerFile.DesignTimeLayout = layout1;
            this.grdAnswerFile.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdAnswerFile.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic;
            this.grdAnswerFile.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown;
            this.grdAnswerFile.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.grdAnswerFile.GroupRowVisualStyle = Janus.Windows.GridEX.GroupRowVisualStyle.Outlook2003;
            this.grdAnswerFile.Location = new System.Drawing.Point(0, 0);
            this.grdAnswerFile.Name = "grdAnswerFile";
            this.grdAnswerFile.RowHeaders = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdAnswerFile.SettingsKey = "AnswerFile.grdAnswerFile";
            this.grdAnswerFile.Size = new System.Drawing.Size(515, 410);
            this.grdAnswerFile.TabIndex = 2;
            this.grdAnswerFile.UseCompatibleTextRendering = true;
            this.grdAnswerFile.UseGroupRowSelector = true;
            this.grdAnswerFile.View = Janus.Windows.GridEX.View.CardView;
            this.grdAnswerFile.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
            this.grdAnswerFile.WatermarkImage.Alpha = 90;
            this.grdAnswerFile.WatermarkImage.Image = ((System.Drawing.Image)(resources.GetObject("grdAnswerFile.WatermarkImage.Image")));
            //
            // InfoFile
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlTable);
            this.Controls.Add(this.pnlTables);
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.pnlHelp);
            this.Name = "InfoFile";
            this.Size = new System.Drawing.Size(658, 418);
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
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Filled by InitializeComponent and released in Dispose.
        /// </summary>
        private IContainer components = null;

        public InfoFile()
        {
            //
            // Required for Windows.Forms Class Composition Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Carga un documento en el control
        /// </summary>
        public void Load(string data)
        {
            try
            {
                // The designer calls into the control as well, so no data is read there.
                if (this.DesignMode) return;

                // Clearing first drops the previous document's grid columns, so an empty string
                // later leaves an empty grid rather than stale data.
                Clear();


                // ReadXML shows its own errors in a message box, so this catch sees little beyond
                // what Clear throws.
                ReadXML(data);
            }
            catch (Exception)
            {
                // Controlamos la excepción pero no hacemos nada
            }
        }

        /// <summary>
        /// Limpia todos los controles
        /// </summary>
        private void Clear()
        {
            grdAnswerFile.ClearStructure();
            if (tvAnswerFile.Nodes.Count > 0)
            {
                // Only the children of the first node are cleared. LoadTreeViewTables rebuilds the
                // whole tree anyway.
                tvAnswerFile.Nodes[0].Nodes.Clear();
            }
        }

        /// <summary>
        /// Lee el documento XML indicado
        /// </summary>
        /// <param name="Data">Documento XML</param>
        public void ReadXML(string Data)
        {
            try
            {
                // An empty string leaves the grid and tree as Clear left them. A null reaches the
                // StringReader, which throws, and that is reported the same way.
                if (Data == "") return;

                // A new DataSet replaces the one built by the designer. The grid only follows it
                // because LoadAnswerFileGrid assigns DataSource again.
                Info = new DataSet();
                // The reader wraps the in-memory text, so the XML is parsed from the string and no
                // file is opened.
                TextReader teReader = new StringReader(Data);
                XmlReaderSettings settings = new XmlReaderSettings();
                // With DTDs prohibited and no resolver, a document that declares a DTD throws
                // here, and its message goes to the message box below.
                settings.DtdProcessing = DtdProcessing.Prohibit;
                // With no resolver, no external entity or schema location in the document is
                // fetched.
                settings.XmlResolver = null;
                // With XmlReadMode.Auto, an inline schema is used if present. Otherwise the schema
                // is inferred, and repeated nested elements become separate related tables.
                Info.ReadXml(XmlReader.Create(teReader, settings), XmlReadMode.Auto);

                // This expects the XML to produce a table named "File". Without one, binding the
                // grid fails inside LoadAnswerFileGrid and its message is shown.
                LoadAnswerFile("File");

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Recupera la información del DataSet Info
        /// </summary>
        /// <param name="tblName"></param>
        private void LoadAnswerFile(string tblName)
        {
            try
            {
                // recupero la tabla principal en el grid
                LoadAnswerFileGrid(tblName);

                // The tree is rebuilt after the grid is bound. At bind time SelectedNode still
                // refers to the old tree, or is null.
                LoadTreeViewTables();
            }
            catch (Exception ex)
            {
                // Si se produce un error lo visualizamos
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Shared by the initial load and by node clicks. It resets the grid options, points the
        /// grid at one table of Info, rebuilds its columns, hides the linking key columns and turns
        /// on the navigator for sub-tables.
        /// </summary>
        private void LoadAnswerFileGrid(string tblName)
        {
            try
            {
                // These settings are reset on every table switch, so the navigator starts off and
                // is only turned back on for child tables.
                grdAnswerFile.AllowAddNew = InheritableBoolean.False;
                grdAnswerFile.AllowDelete = InheritableBoolean.False;
                grdAnswerFile.View = Janus.Windows.GridEX.View.CardView;
                grdAnswerFile.RecordNavigator = false;


                // Each card caption then begins with the table name, for example "File".
                grdAnswerFile.CardCaptionPrefix = tblName;
                grdAnswerFile.DataMember = tblName;

                // Setting DataSource after DataMember makes the grid bind to that table within the
                // current Info, not the DataSet assigned at design time.
                grdAnswerFile.DataSource = Info;

                grdAnswerFile.SuspendLayout();
                // Hidden while the structure is rebuilt, so the cards aren't drawn half-built. The
                // lines after the try undo this.
                grdAnswerFile.Visible = false;
                try
                {
                    // A failed structure retrieval is ignored here. A grid left without tables
                    // then fails at Tables[0], and that is reported by the catches below.
                    grdAnswerFile.RetrieveStructure();
                }
                catch { }
                // Procesamos los eventos para poder ver la jerarquia correctamente
                System.Windows.Forms.Application.DoEvents();

                // Tables[0] is the root table bound to DataMember, and child tables follow it in
                // the collection.
                grdAnswerFile.Tables[0].PreviewRow = true;
                foreach (Janus.Windows.GridEX.GridEXTable table in grdAnswerFile.Tables)
                {
                    // ReadXml adds "<parent>_Id" style columns to link nested tables, as with
                    // File_Id. These key columns carry no answer data, so they are hidden from the
                    // cards.
                    if (table.Columns.Contains("ID"))
                    {
                        table.Columns["ID"].Visible = false;
                        table.Columns["ID"].PrintMode = Janus.Windows.GridEX.ColumnPrintMode.AllPages;
                    }
                    if (table.Columns.Contains("ParentID"))
                    {
                        table.Columns["ParentID"].Visible = false;
                        table.Columns["ParentID"].PrintMode = Janus.Windows.GridEX.ColumnPrintMode.AllPages;
                    }
                    // EndsWith is case-sensitive, so "File_Id" is hidden while "FILE_ID" or "Name"
                    // stay visible.
                    foreach (Janus.Windows.GridEX.GridEXColumn col in table.Columns)
                        if (col.Key.EndsWith("_Id"))
                        {
                            col.Visible = false;
                            col.PrintMode = Janus.Windows.GridEX.ColumnPrintMode.AllPages;
                        }
                }
                // The root node is level 0 and stands for "File", so only the sub-table nodes get
                // a record navigator.
                if (tvAnswerFile.SelectedNode != null)
                    if (tvAnswerFile.SelectedNode.Level > 0)
                        grdAnswerFile.RecordNavigator = true;
            }
            catch (ArgumentOutOfRangeException excep)
            {
                MessageBox.Show(excep.Message);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            // This sits outside the try so the grid is always made visible again, even after a
            // failure.
            grdAnswerFile.Visible = true;
            grdAnswerFile.ResumeLayout();
        }

        /// <summary>
        /// Rebuilds the tree from scratch. Every table except "File" becomes a direct child of the
        /// root, whatever its nesting in the XML, so a table nested two levels deep still appears
        /// one level below the root. Errors here are swallowed, which leaves the tree partly built
        /// or empty.
        /// </summary>
        private void LoadTreeViewTables()
        {
            try
            {
                tvAnswerFile.Nodes.Clear();

                TreeNode ndRoot = new TreeNode();
                ndRoot.Name = "ndRoot";
                ndRoot.Text = "Info File";
                ndRoot.Tag = "File";
                ndRoot.SelectedImageKey = "AnswerFile";
                ndRoot.ImageKey = "AnswerFile";
                tvAnswerFile.Nodes.Add(ndRoot);

                // "File" is skipped because the root node already stands for it. The comparison is
                // case-sensitive.
                foreach (DataTable _tbl in Info.Tables)
                    if (_tbl.TableName != "File")
                        addChildNode(ndRoot, _tbl.TableName);

                // Expanding the tree shows every table at once, because all of them hang from the
                // root.
                tvAnswerFile.ExpandAll();
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Añade un nodo hijo para la tabla indicada
        /// </summary>
        /// <param name="tnParent">Nodo el cual le añadimos un hijo.</param>
        /// <param name="tblName">Nombre de la tabla.</param>
        /// <returns>Nodo TreeNode.</returns>
        private TreeNode addChildNode(TreeNode tnParent, string tblName)
        {
            //Nuevo nodo 
            TreeNode _nuevo = new TreeNode();
            //Asignamos texto a la etiqueta del nodo - nombre de la tabla
            _nuevo.Text = tblName;
            // The Tag holds the table name used as the grid's DataMember, separate from the
            // display text.
            _nuevo.Tag = tblName;
            // "Repeat" is a key set on imgList in InitializeComponent. An unknown key would show
            // no image.
            _nuevo.SelectedImageKey = "Repeat";
            _nuevo.ImageKey = "Repeat";

            //En el TreeView, añadimos el nodo _nuevo como hijo del padre.
            tnParent.Nodes.Add(_nuevo);
            return _nuevo;
        }

        #region Eventos

        private void tvAnswerFile_MouseDown(object sender, MouseEventArgs e)
        {
            // The node is selected on mouse-down, so SelectedNode already matches the clicked node
            // when NodeMouseClick reloads the grid. A click on empty space sets it to null.
            tvAnswerFile.SelectedNode = tvAnswerFile.GetNodeAt(e.X, e.Y);
        }

        /// <summary>
        /// Evento para seleccionar la tabla
        /// </summary>
        private void tvAnswerFile_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // Every node built here has a string Tag holding a table name, and the root's Tag is
            // "File".
            LoadAnswerFileGrid(e.Node.Tag.ToString());
        }
        #endregion

    }
}
