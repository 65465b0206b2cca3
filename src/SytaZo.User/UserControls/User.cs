/*
 * Edits one user record in a card-view grid and that user's group memberships in a second grid.
 * Both grids bind to DataSets fetched by a SytaZo.User.User object, and SaveData sends both back
 * as XML, with the group changes sent together with the current UserID. LoadData and New change
 * the user through the UserID setter, which asks whether to save pending edits first. Edits in
 * either grid set the dirty flag that drives that prompt.
 */
namespace SytaZo.User.UserControls 
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Data;
	
	public class User : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.IContainer components = null;
		private Janus.Windows.GridEX.GridEX gridMain;
		private Janus.Windows.GridEX.GridEX grdGroups;
		private string _userid= "";
		/// <summary>
		/// Set by either grid's CellEdited; cleared by SaveData, Delete or a No answer to the
		/// prompt.
		/// </summary>
		private bool _isdirty = false;
		private DataSet _dsUser = new DataSet();
		private DataSet _dsGroups = new DataSet();

		public User()
		{
			InitializeComponent();
		}

		public string UserID
		{
			set 
			{
				if (_isdirty)
				{
					// Cancel leaves the previous ID in place and keeps the unsaved edits; Yes
					// saves before the switch, so the save still goes out under the old ID; No
					// drops them.
					DialogResult result = MessageBox.Show("User information has been changed, do you want to save?","Save",MessageBoxButtons.YesNoCancel,MessageBoxIcon.Question);
					if (result == DialogResult.Cancel)
						return;
					else if (result == DialogResult.Yes)
						SaveData();
					else
						_isdirty = false;
				}
				_userid = value;
			}
			get 
			{
				return _userid;
			}
		}
		public void LoadData(string userid)
		{
			this.UserID = userid;
			// Still dirty here only if the prompt was cancelled, so the grids keep the current
			// user and its edits.
			if (_isdirty)
				return;
			SytaZo.User.User u = new SytaZo.User.User();
			_dsUser = u.UserGet(userid);
			gridMain.DataMember = "USer";
			gridMain.DataSource = _dsUser;
			_dsGroups = u.UserGroupsGet(userid);
			grdGroups.DataMember = "UserGroups";
			grdGroups.DataSource = _dsGroups;
			// Without the flag the groups grid is hidden, but its data is still loaded and still
			// saved by SaveData.
			if (!SytaZo.SystemFramework.Helper.License.License.isOnlineAdmin)
				grdGroups.Visible = false;

		}

		public void New()
		{
			// Setting UserID runs the unsaved-changes prompt first, and if it is cancelled no row
			// is added.
			this.UserID = System.Guid.NewGuid().ToString();
			if (_isdirty)
				return;
			DataRow row = _dsUser.Tables[0].NewRow();
			row["ID"] = this.UserID;
			_dsUser.Tables[0].Rows.Add(row);
			// The new row is added before index 0 is removed, so a table that held one loaded user
			// ends up holding only the new row, which MoveLast then selects.
			_dsUser.Tables[0].Rows.RemoveAt(0);
			gridMain.MoveLast();
		}
		public void Delete()
		{
			SytaZo.User.User u = new SytaZo.User.User();
			u.UserDelete(this.UserID);
			gridMain.Delete();
			_isdirty = false;
		}
		public void SaveData()
		{
			SytaZo.User.User u = new SytaZo.User.User();
			// The user rows and the group rows go out in separate calls.
			u.UserUpdate(_dsUser.GetXml());
			u.UserGroupsUpdate(_dsGroups.GetXml() , this.UserID);
			_isdirty = false;
		}
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Janus.Windows.GridEX.GridEXLayout gridMain_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SytaZo.User.UserControls.User));
			Janus.Windows.GridEX.GridEXLayout grdGroups_DesignTimeLayout = new Janus.Windows.GridEX.GridEXLayout();
			Janus.Windows.Common.Layouts.JanusLayoutReference grdGroups_DesignTimeLayout_Reference_0 = new Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column1.Image");
			this.gridMain = new Janus.Windows.GridEX.GridEX();
			this.grdGroups = new Janus.Windows.GridEX.GridEX();
			((System.ComponentModel.ISupportInitialize)(this.gridMain)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.grdGroups)).BeginInit();
			this.SuspendLayout();
			// 
			// gridMain
			// 
			this.gridMain.BorderStyle = Janus.Windows.GridEX.BorderStyle.None;
			this.gridMain.CardCaptionFormatStyle.BackgroundImageDrawMode = Janus.Windows.GridEX.BackgroundImageDrawMode.Space;
			this.gridMain.CardCaptionFormatStyle.FontSize = 13F;
			this.gridMain.CardCaptionFormatStyle.ImageHorizontalAlignment = Janus.Windows.GridEX.ImageHorizontalAlignment.Right;
			this.gridMain.CardCaptionFormatStyle.ImageVerticalAlignment = Janus.Windows.GridEX.ImageVerticalAlignment.Center;
			this.gridMain.CardCaptionFormatStyle.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near;
			this.gridMain.CardCaptionPrefix = "User";
			this.gridMain.CardColumnHeaderFormatStyle.ImageHorizontalAlignment = Janus.Windows.GridEX.ImageHorizontalAlignment.Center;
			this.gridMain.CardColumnHeaderFormatStyle.ImageVerticalAlignment = Janus.Windows.GridEX.ImageVerticalAlignment.Center;
			this.gridMain.CardSpacing = 2;
			this.gridMain.CardWidth = 290;
			this.gridMain.CenterSingleCard = false;
			gridMain_DesignTimeLayout.LayoutString = resources.GetString("gridMain_DesignTimeLayout.LayoutString");
			this.gridMain.DesignTimeLayout = gridMain_DesignTimeLayout;
			this.gridMain.Dock = System.Windows.Forms.DockStyle.Top;
			this.gridMain.ExpandableCards = false;
			this.gridMain.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.gridMain.GroupByBoxVisible = false;
			this.gridMain.Location = new System.Drawing.Point(0, 0);
			this.gridMain.Name = "gridMain";
			this.gridMain.Size = new System.Drawing.Size(294, 377);
			this.gridMain.TabIndex = 50;
			this.gridMain.View = Janus.Windows.GridEX.View.CardView;
			this.gridMain.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003;
			this.gridMain.WatermarkImage.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.gridMain.CellEdited += new Janus.Windows.GridEX.ColumnActionEventHandler(this.gridMain_CellEdited);
			this.gridMain.LinkClicked += new Janus.Windows.GridEX.ColumnActionEventHandler(this.gridMain_LinkClicked);
			// 
			// grdGroups
			// 
			this.grdGroups.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.grdGroups.BorderStyle = Janus.Windows.GridEX.BorderStyle.FixedSingle;
			grdGroups_DesignTimeLayout_Reference_0.Instance = resources.GetObject("grdGroups_DesignTimeLayout_Reference_0.Instance");
			grdGroups_DesignTimeLayout.LayoutReferences.AddRange(new Janus.Windows.Common.Layouts.JanusLayoutReference[] {
																															 grdGroups_DesignTimeLayout_Reference_0});
			grdGroups_DesignTimeLayout.LayoutString = resources.GetString("grdGroups_DesignTimeLayout.LayoutString");
			this.grdGroups.DesignTimeLayout = grdGroups_DesignTimeLayout;
			this.grdGroups.Font = new System.Drawing.Font("Microsoft Sans Serif", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.grdGroups.GridLines = Janus.Windows.GridEX.GridLines.Vertical;
			this.grdGroups.GroupByBoxVisible = false;
			this.grdGroups.Location = new System.Drawing.Point(0, 378);
			this.grdGroups.Name = "grdGroups";
			this.grdGroups.Size = new System.Drawing.Size(292, 91);
			this.grdGroups.TabIndex = 0;
			this.grdGroups.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003;
			this.grdGroups.CellEdited += new Janus.Windows.GridEX.ColumnActionEventHandler(this.grdGroups_CellEdited);
			this.grdGroups.FormattingRow += new Janus.Windows.GridEX.RowLoadEventHandler(this.grdGroups_FormattingRow);
			// 
			// User
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.gridMain);
			this.Controls.Add(this.grdGroups);
			this.Name = "User";
			this.Size = new System.Drawing.Size(294, 473);
			((System.ComponentModel.ISupportInitialize)(this.gridMain)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.grdGroups)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void grdGroups_FormattingRow(object sender, Janus.Windows.GridEX.RowLoadEventArgs e)
		{
		
		}

		private void gridMain_LinkClicked(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
		{
		
		}

		private void gridMain_CellEdited(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
		{
			// Any committed cell edit marks the control dirty, so the next change of UserID asks
			// before discarding the edit.
			_isdirty = true;
		}

		private void grdGroups_CellEdited(object sender, Janus.Windows.GridEX.ColumnActionEventArgs e)
		{
			_isdirty = true;
		}
}
}
