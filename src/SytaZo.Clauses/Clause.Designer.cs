namespace SytaZo.Clauses.UserControls
{
    partial class Clause
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Janus.Windows.GridEX.GridEXLayout grdClause_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Clause));
            this.dsClause = new SytaZo.Clauses.Datasets.ClauseLibrary();
            this.pnlMgrMain = new Janus.Windows.UI.Dock.UIPanelManager(this.components);
            this.pnlClause = new Janus.Windows.UI.Dock.UIPanel();
            this.pnlClauseContainer = new Janus.Windows.UI.Dock.UIPanelInnerContainer();
            this.grdClause = new Janus.Windows.GridEX.GridEX();
            this.bsMain = new System.Windows.Forms.BindingSource(this.components);
            this.bnMain = new System.Windows.Forms.BindingNavigator(this.components);
            this.bindingNavigatorAddNewItem = new System.Windows.Forms.ToolStripButton();
            this.bindingNavigatorDeleteItem = new System.Windows.Forms.ToolStripButton();
            this.btnSave = new System.Windows.Forms.ToolStripButton();
            this.btnPrint = new System.Windows.Forms.ToolStripButton();
            this.btnSep = new System.Windows.Forms.ToolStripSeparator();
            this.gridPrintPreview = new Janus.Windows.GridEX.GridEXPrintDocument();
            ((System.ComponentModel.ISupportInitialize)(this.dsClause)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlMgrMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlClause)).BeginInit();
            this.pnlClause.SuspendLayout();
            this.pnlClauseContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdClause)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bnMain)).BeginInit();
            this.bnMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // dsClause
            // 
            this.dsClause.DataSetName = "ClauseLibrary";
            this.dsClause.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // pnlMgrMain
            // 
            this.pnlMgrMain.ContainerControl = this;
            this.pnlMgrMain.DefaultPanelSettings.AutoHideButtonVisible = false;
            this.pnlMgrMain.DefaultPanelSettings.BorderPanel = false;
            this.pnlMgrMain.DefaultPanelSettings.CaptionStyle = Janus.Windows.UI.Dock.PanelCaptionStyle.Dark;
            this.pnlMgrMain.DefaultPanelSettings.CloseButtonVisible = false;
            this.pnlMgrMain.DefaultPanelSettings.DarkCaptionFormatStyle.Font = new System.Drawing.Font("Arial", 11F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pnlMgrMain.PanelPadding.Bottom = 0;
            this.pnlMgrMain.PanelPadding.Left = 0;
            this.pnlMgrMain.PanelPadding.Right = 0;
            this.pnlMgrMain.PanelPadding.Top = 0;
            this.pnlClause.Id = new System.Guid("fc15d3bf-f0bb-4aba-8ec8-3b0801ad4007");
            this.pnlMgrMain.Panels.Add(this.pnlClause);
            // 
            // Design Time Panel Info:
            // 
            this.pnlMgrMain.BeginPanelInfo();
            this.pnlMgrMain.AddDockPanelInfo(new System.Guid("fc15d3bf-f0bb-4aba-8ec8-3b0801ad4007"), Janus.Windows.UI.Dock.PanelDockStyle.Fill, new System.Drawing.Size(511, 373), true);
            this.pnlMgrMain.AddFloatingPanelInfo(new System.Guid("fc15d3bf-f0bb-4aba-8ec8-3b0801ad4007"), new System.Drawing.Point(-1, -1), new System.Drawing.Size(-1, -1), false);
            this.pnlMgrMain.EndPanelInfo();
            // 
            // pnlClause
            // 
            this.pnlClause.ActiveCaptionMode = Janus.Windows.UI.Dock.ActiveCaptionMode.Never;
            this.pnlClause.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False;
            this.pnlClause.InnerContainer = this.pnlClauseContainer;
            this.pnlClause.Location = new System.Drawing.Point(0, 0);
            this.pnlClause.Name = "pnlClause";
            this.pnlClause.Size = new System.Drawing.Size(511, 373);
            this.pnlClause.TabIndex = 4;
            this.pnlClause.Text = "Clause";
            this.pnlClause.UseActiveCaptionStyle = Janus.Windows.UI.InheritableBoolean.False;
            // 
            // pnlClauseContainer
            // 
            this.pnlClauseContainer.Controls.Add(this.grdClause);
            this.pnlClauseContainer.Location = new System.Drawing.Point(0, 0);
            this.pnlClauseContainer.Name = "pnlClauseContainer";
            this.pnlClauseContainer.Size = new System.Drawing.Size(511, 373);
            this.pnlClauseContainer.TabIndex = 0;
            // 
            // grdClause
            // 
            this.grdClause.AllowAddNew = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdClause.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.True;
            this.grdClause.BorderStyle = Janus.Windows.GridEX.BorderStyle.None;
            this.grdClause.CardSpacing = 8;
            this.grdClause.CardWidth = 450;
            this.grdClause.CenterSingleCard = false;
            this.grdClause.DataSource = this.bsMain;
            grdClause_DesignTimeLayout.LayoutString = resources.GetString("grdClause_DesignTimeLayout.LayoutString");
            this.grdClause.DesignTimeLayout = grdClause_DesignTimeLayout;
            this.grdClause.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdClause.ExpandableCards = false;
            this.grdClause.GroupByBoxVisible = false;
            this.grdClause.Location = new System.Drawing.Point(0, 0);
            this.grdClause.Name = "grdClause";
            this.grdClause.NewRowPosition = Janus.Windows.GridEX.NewRowPosition.BottomRow;
            this.grdClause.Size = new System.Drawing.Size(511, 373);
            this.grdClause.TabIndex = 1;
            this.grdClause.View = Janus.Windows.GridEX.View.CardView;
            this.grdClause.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
            this.grdClause.ColumnButtonClick += new Janus.Windows.GridEX.ColumnActionEventHandler(this.grdClause_ColumnButtonClick);
            this.grdClause.CellEdited += new Janus.Windows.GridEX.ColumnActionEventHandler(this.grdClause_CellEdited);
            this.grdClause.Validated += new System.EventHandler(this.grdClause_Validated);
            this.grdClause.CellUpdated += new Janus.Windows.GridEX.ColumnActionEventHandler(this.grdClause_CellUpdated);
            // 
            // bsMain
            // 
            this.bsMain.DataMember = "Clause";
            this.bsMain.DataSource = this.dsClause;
            // 
            // bnMain
            // 
            this.bnMain.AddNewItem = this.bindingNavigatorAddNewItem;
            this.bnMain.BindingSource = this.bsMain;
            this.bnMain.CountItem = null;
            this.bnMain.DeleteItem = this.bindingNavigatorDeleteItem;
            this.bnMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnSave,
            this.btnPrint,
            this.btnSep,
            this.bindingNavigatorAddNewItem,
            this.bindingNavigatorDeleteItem});
            this.bnMain.Location = new System.Drawing.Point(0, 0);
            this.bnMain.MoveFirstItem = null;
            this.bnMain.MoveLastItem = null;
            this.bnMain.MoveNextItem = null;
            this.bnMain.MovePreviousItem = null;
            this.bnMain.Name = "bnMain";
            this.bnMain.PositionItem = null;
            this.bnMain.Size = new System.Drawing.Size(511, 25);
            this.bnMain.TabIndex = 5;
            this.bnMain.Text = "Clause";
            this.bnMain.Visible = false;
            this.bnMain.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.bnMain_ItemClicked);
            // 
            // bindingNavigatorAddNewItem
            // 
            this.bindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorAddNewItem.Image = ((System.Drawing.Image)(resources.GetObject("bindingNavigatorAddNewItem.Image")));
            this.bindingNavigatorAddNewItem.Name = "bindingNavigatorAddNewItem";
            this.bindingNavigatorAddNewItem.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorAddNewItem.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorAddNewItem.Text = "Add new";
            // 
            // bindingNavigatorDeleteItem
            // 
            this.bindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorDeleteItem.Image = ((System.Drawing.Image)(resources.GetObject("bindingNavigatorDeleteItem.Image")));
            this.bindingNavigatorDeleteItem.Name = "bindingNavigatorDeleteItem";
            this.bindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorDeleteItem.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorDeleteItem.Text = "Delete";
            // 
            // btnSave
            // 
            this.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnSave.Image = global::SytaZo.Clauses.Properties.Resources.saveHS;
            this.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(23, 22);
            this.btnSave.Text = "Save Clause Library";
            this.btnSave.Visible = false;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnPrint
            // 
            this.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnPrint.Image = global::SytaZo.Clauses.Properties.Resources.PrintHS;
            this.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(23, 22);
            this.btnPrint.Text = "toolStripButton1";
            this.btnPrint.Click += new System.EventHandler(this.btnPrint_Click);
            // 
            // btnSep
            // 
            this.btnSep.Name = "btnSep";
            this.btnSep.Size = new System.Drawing.Size(6, 25);
            // 
            // gridPrintPreview
            // 
            this.gridPrintPreview.GridEX = this.grdClause;
            // 
            // Clause
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlClause);
            this.Controls.Add(this.bnMain);
            this.Name = "Clause";
            this.Size = new System.Drawing.Size(511, 373);
            ((System.ComponentModel.ISupportInitialize)(this.dsClause)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlMgrMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pnlClause)).EndInit();
            this.pnlClause.ResumeLayout(false);
            this.pnlClauseContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdClause)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bnMain)).EndInit();
            this.bnMain.ResumeLayout(false);
            this.bnMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private Janus.Windows.UI.Dock.UIPanelManager pnlMgrMain;
        private Janus.Windows.UI.Dock.UIPanel pnlClause;
        private Janus.Windows.UI.Dock.UIPanelInnerContainer pnlClauseContainer;
        private Janus.Windows.GridEX.GridEX grdClause;
        private System.Windows.Forms.BindingNavigator bnMain;
        private System.Windows.Forms.ToolStripButton bindingNavigatorAddNewItem;
        private System.Windows.Forms.ToolStripButton bindingNavigatorDeleteItem;
        private System.Windows.Forms.BindingSource bsMain;
        private System.Windows.Forms.ToolStripButton btnSave;
        private System.Windows.Forms.ToolStripSeparator btnSep;
        public SytaZo.Clauses.Datasets.ClauseLibrary dsClause;
        private Janus.Windows.GridEX.GridEXPrintDocument gridPrintPreview;
        private System.Windows.Forms.ToolStripButton btnPrint;
    }
}
