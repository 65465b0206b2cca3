namespace SytaZo.Library.UserControls
{
	public partial class Permissions
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			Janus.Windows.GridEX.GridEXLayout gridMain_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
			Janus.Windows.Common.Layouts.JanusLayoutReference gridMain_DesignTimeLayout_Reference_0 = new Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column1.Image");
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Permissions));
			this.gridMain = new Janus.Windows.GridEX.GridEX();
			((System.ComponentModel.ISupportInitialize)(this.gridMain)).BeginInit();
			this.SuspendLayout();
			//
			//gridMain_DesignTimeLayout_Reference_0
			//
			gridMain_DesignTimeLayout_Reference_0.Instance = resources.GetObject("gridMain_DesignTimeLayout_Reference_0.Instance");
			gridMain_DesignTimeLayout.LayoutReferences.AddRange(new Janus.Windows.Common.Layouts.JanusLayoutReference[] { gridMain_DesignTimeLayout_Reference_0 });
			gridMain_DesignTimeLayout.LayoutString = resources.GetString("gridMain_DesignTimeLayout.LayoutString");
			this.gridMain.DesignTimeLayout = gridMain_DesignTimeLayout;
			this.gridMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.gridMain.GroupByBoxVisible = false;
			this.gridMain.Location = new System.Drawing.Point(0, 0);
			this.gridMain.Name = "gridMain";
			this.gridMain.Size = new System.Drawing.Size(337, 202);
			this.gridMain.TabIndex = 1;
			this.gridMain.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
			//
			//Permissions
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.gridMain);
			this.Name = "Permissions";
			this.Size = new System.Drawing.Size(337, 202);
			((System.ComponentModel.ISupportInitialize)(this.gridMain)).EndInit();
			this.ResumeLayout(false);

		}

		#region Component Designer generated code
		private Janus.Windows.GridEX.GridEX gridMain;
		#endregion
	}
}
