namespace SytaZo.Library.UserControls {
    
    
    public partial class FileReviewer {
        
        private System.ComponentModel.IContainer components = null;
        
        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        private void InitializeComponent() {
            Janus.Windows.GridEX.GridEXLayout gridMain_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FileReviewer));
            this.gridMain = new Janus.Windows.GridEX.GridEX();
            ((System.ComponentModel.ISupportInitialize)(this.gridMain)).BeginInit();
            this.SuspendLayout();
            // 
            // gridMain
            // 
            gridMain_DesignTimeLayout.LayoutString = resources.GetString("gridMain_DesignTimeLayout.LayoutString");
            this.gridMain.DesignTimeLayout = gridMain_DesignTimeLayout;
            this.gridMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridMain.GroupByBoxVisible = false;
            this.gridMain.Location = new System.Drawing.Point(0, 0);
            this.gridMain.Name = "gridMain";
            this.gridMain.Size = new System.Drawing.Size(310, 176);
            this.gridMain.TabIndex = 0;
            this.gridMain.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
            // 
            // FileReviewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gridMain);
            this.Name = "FileReviewer";
            this.Size = new System.Drawing.Size(310, 176);
            ((System.ComponentModel.ISupportInitialize)(this.gridMain)).EndInit();
            this.ResumeLayout(false);

        }
        
        #region Component Designer generated code
        
        private Janus.Windows.GridEX.GridEX gridMain;
        #endregion
    }
}
