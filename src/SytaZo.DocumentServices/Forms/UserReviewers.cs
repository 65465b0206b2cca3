/*
 * Shows a modal dialog listing the reviewers of a library in a read-only grid, and afterwards
 * gives the chosen row's email, ID and name. Callers use ShowDialog(libraryid), which first calls
 * LoadUsers to fetch a DataSet from the User web service and bind it to the grid, then shows the
 * form. The Reviewer properties read the grid's current row once the dialog has closed.
 */
namespace SytaZo.DocumentServices.Forms
{
    using Janus.Windows.EditControls;
    using Janus.Windows.GridEX;
    using System.Data;
    using System.Net;
    using System.Xml.Xsl;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using SytaZo;
    using SytaZo.DocumentServices;
    using SytaZo.DocumentServices.Zume.User;
    using SytaZo.Encryption;
    using SytaZo.SystemFramework.Helper.License;
    using SytaZo.SystemFramework.Properties;

    public class UserReviewers : Form
    {
        private IContainer components = null;
        private Panel pnlFooter;
        private UIButton btnok;
        private UIButton btnCancel;
        private GridEX grdMain;

        public UserReviewers()
        {
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void grdMain_DoubleClick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The grid's columns come from a resource entry for the design-time layout, not from code,
        /// so column changes are made there.
        /// </summary>
        private void InitializeComponent()
        {
            GridEXLayout layout = new GridEXLayout();
            ComponentResourceManager manager = new ComponentResourceManager(typeof(UserReviewers));
            this.pnlFooter = new Panel();
            this.btnok = new UIButton();
            this.btnCancel = new UIButton();
            this.grdMain = new GridEX();
            this.pnlFooter.SuspendLayout();
            ((ISupportInitialize) this.grdMain).BeginInit();
            base.SuspendLayout();
            this.pnlFooter.Controls.Add(this.btnok);
            this.pnlFooter.Controls.Add(this.btnCancel);
            this.pnlFooter.Dock = DockStyle.Bottom;
            this.pnlFooter.Location = new Point(0, 351);
            this.pnlFooter.Name = "pnlFooter";
            this.pnlFooter.Size = new Size(416, 32);
            this.pnlFooter.TabIndex = 6;
            this.btnok.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnok.DialogResult = DialogResult.OK;
            this.btnok.Location = new Point(229, 4);
            this.btnok.Name = "btnok";
            this.btnok.Size = new Size(87, 23);
            this.btnok.TabIndex = 2;
            this.btnok.Text = "Ok";
            this.btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(324, 4);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(87, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.grdMain.AllowEdit = InheritableBoolean.False;
            layout.LayoutString = manager.GetString("grdMain_DesignTimeLayout.LayoutString");
            this.grdMain.DesignTimeLayout = layout;
            this.grdMain.Dock = DockStyle.Fill;
            this.grdMain.GroupByBoxVisible = false;
            this.grdMain.Location = new Point(0, 0);
            this.grdMain.Name = "grdMain";
            this.grdMain.Size = new Size(416, 351);
            this.grdMain.TabIndex = 7;
            this.grdMain.VisualStyle = VisualStyle.Office2007;
            this.grdMain.DoubleClick += new EventHandler(this.grdMain_DoubleClick);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(416, 383);
            base.ControlBox = false;
            base.Controls.Add(this.grdMain);
            base.Controls.Add(this.pnlFooter);
            base.Name = "UserReviewers";
            base.ShowInTaskbar = false;
            this.Text = "Reviewers";
            base.Load += new EventHandler(this.UserReviewers_Load);
            this.pnlFooter.ResumeLayout(false);
            ((ISupportInitialize) this.grdMain).EndInit();
            base.ResumeLayout(false);
        }

        private void LoadUsers(string libraryid)
        {
            // Both the proxy and the service call use the default credentials of the current
            // security context.
            SytaZo.DocumentServices.Zume.User.User user = new SytaZo.DocumentServices.Zume.User.User();
            user.Proxy = WebProxy.GetDefaultProxy();
            user.Proxy.Credentials = CredentialCache.DefaultCredentials;
            user.Credentials = CredentialCache.DefaultCredentials;
            // The Server setting needs no trailing slash, or the URL gets a double slash.
            user.Url = SytaZo.SystemFramework.Properties.General.Default.Server + @"/User.asmx";
            // The library ID is sent only in encrypted form; the parameter is overwritten with it.
            libraryid = Encrypt.Encrypt64(libraryid, SytaZo.Encryption.Keys.KeySytaZoWebServices).ToString();
            // The second argument is the licensed user in already-encrypted form, so both
            // identifiers travel encrypted.
            DataSet set = user.UserGetReviewers(libraryid, SytaZo.SystemFramework.Helper.License.License.EncryptedUser);
            // Must match the name of the table in the DataSet the service returns.
            this.grdMain.DataMember = "Reviewers";
            this.grdMain.DataSource = set;
        }

        /// <summary>
        /// Reads the grid's current row, so it only means something after ShowDialog returned OK
        /// with a row selected.
        /// </summary>
        public string ReviewerEmail
        {
            get
            {
                return this.grdMain.GetValue("Email").ToString();
            }
        }

        public string ReviewerID
        {
            get
            {
                // Like the other Reviewer properties, this reads the current row by column name,
                // so "Email", "ID" and "Name" must exist in the returned Reviewers table.
                return this.grdMain.GetValue("ID").ToString();
            }
        }

        public string ReviewerName
        {
            get
            {
                return this.grdMain.GetValue("Name").ToString();
            }
        }

        /// <summary>
        /// Binds the grid before the form appears, so a failing service call throws here and the
        /// dialog never opens.
        /// </summary>
        public DialogResult ShowDialog(string libraryid)
        {
            this.LoadUsers(libraryid);
            // With the control box hidden, the dialog closes through the buttons, which return OK
            // or Cancel through their DialogResult.
            return base.ShowDialog();
        }

        private void UserReviewers_Load(object sender, EventArgs e)
        {
        }
    }
}
