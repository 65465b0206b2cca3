/*
 * Wraps one drop-down multi-column combo that lists users fetched from the server's Library.asmx
 * service and exposes the chosen row's ID, display text and hidden email. A caller fills it with
 * LoadUsers or LoadReviewers. Each of these rebinds the same combo to a different table and value
 * column, so UserID returns whichever column the latest load chose. Selection changes in the combo
 * are passed on through the ValueChanged event.
 */
namespace SytaZo.DocumentServices.UserControls
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Net;
    using System.Windows.Forms;
    using SytaZo.SystemFramework.Properties;
    using License = SytaZo.SystemFramework.Helper.License.License;

    public class ucUsers : UserControl
    {
        private IContainer components = null;
        /// <summary>
        /// Docked to fill the whole control; both load methods rebind its drop-down list instead of
        /// replacing the combo.
        /// </summary>
        public Janus.Windows.GridEX.EditControls.MultiColumnCombo cboUsers;

        public event EventHandler ValueChanged;

        public ucUsers()
        {
            this.InitializeComponent();
            // This runs after InitializeComponent because the Email and Name columns come from the
            // design-time layout it loads. Email stays in the bound data so the Email property can
            // still read it, but it is not shown in the list.
            this.cboUsers.DropDownList.Columns["Email"].Visible = false;
            // The Name column is the combo width less 22. At the designer width of 175 that gives
            // 153.
            this.cboUsers.DropDownList.Columns["Name"].Width = this.cboUsers.Width - 22;
        }

        private void cboUsers_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                // Relays the combo's change with the combo as sender. The empty catch swallows any
                // exception from this call, including the one thrown when nothing is subscribed,
                // so a selection change never surfaces an error.
                this.ValueChanged(sender, e);
            }
            catch
            {
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            Janus.Windows.GridEX.GridEXLayout layout = new Janus.Windows.GridEX.GridEXLayout();
            ComponentResourceManager manager = new ComponentResourceManager(typeof(ucUsers));
            this.cboUsers = new Janus.Windows.GridEX.EditControls.MultiColumnCombo();
            ((ISupportInitialize)this.cboUsers).BeginInit();
            base.SuspendLayout();
            this.cboUsers.ComboStyle = Janus.Windows.GridEX.ComboStyle.DropDownList;
            layout.LayoutString = manager.GetString("cboUsers_DesignTimeLayout.LayoutString");
            this.cboUsers.DesignTimeLayout = layout;
            this.cboUsers.Dock = DockStyle.Fill;
            this.cboUsers.Location = new Point(0, 0);
            this.cboUsers.Name = "cboUsers";
            this.cboUsers.SelectedIndex = -1;
            this.cboUsers.SelectedItem = null;
            this.cboUsers.Size = new Size(175, 20);
            this.cboUsers.TabIndex = 0;
            this.cboUsers.ValueChanged += new EventHandler(this.cboUsers_ValueChanged);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.cboUsers);
            base.Name = "ucUsers";
            base.Size = new Size(175, 20);
            ((ISupportInitialize)this.cboUsers).EndInit();
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        public void LoadReviewers(string FileID)
        {
            // A null FileID returns without touching the combo, leaving any earlier binding and
            // selection in place.
            if (FileID != null)
            {
                Qualetra.Library.Library library = new Qualetra.Library.Library();
                library.Proxy = WebProxy.GetDefaultProxy();
                library.Proxy.Credentials = CredentialCache.DefaultCredentials;
                library.Credentials = CredentialCache.DefaultCredentials;
                library.Url = General.Default.Server + "/Library.asmx";
                // The file ID is encrypted with the web-services key before it is sent, along with
                // the licensed user's encrypted identity.
                FileID = Encryption.Encrypt.Encrypt64(FileID, Encryption.Keys.KeySytaZoWebServices).ToString();
                DataSet set = library.FileReviewersGet(FileID, License.EncryptedUser);
                // Reviewer rows are keyed by UserID, so after this load the UserID property
                // returns that column.
                this.cboUsers.DropDownList.ValueMember = "UserID";
                this.cboUsers.DropDownList.DisplayMember = "Name";
                this.cboUsers.DropDownList.DataMember = "FileReviewers";
                // The data source is assigned last so the value, display and data members are
                // already set when the combo binds.
                this.cboUsers.DropDownList.DataSource = set;
            }
        }

        public void LoadUsers()
        {
            Qualetra.Library.Library library = new Qualetra.Library.Library();
            library.Proxy = WebProxy.GetDefaultProxy();
            library.Proxy.Credentials = CredentialCache.DefaultCredentials;
            library.Credentials = CredentialCache.DefaultCredentials;
            library.Url = General.Default.Server + "/Library.asmx";
            string libraryID = License.LibraryID;
            // The licence's library ID is encrypted the same way as the file ID in LoadReviewers
            // before the request.
            libraryID = Encryption.Encrypt.Encrypt64(libraryID, Encryption.Keys.KeySytaZoWebServices).ToString();
            DataSet set = library.UsersGet(libraryID, License.EncryptedUser);
            // Here the value column is ID, unlike the UserID column used by LoadReviewers.
            this.cboUsers.DropDownList.ValueMember = "ID";
            this.cboUsers.DropDownList.DisplayMember = "Name";
            this.cboUsers.DropDownList.DataMember = "USers";
            this.cboUsers.DropDownList.DataSource = set;
        }

        public string Email
        {
            get
            {
                string str = "";
                try
                {
                    // Reads Email from the current row. When there is no row or the cell is null,
                    // the exception is swallowed and an empty string is returned.
                    str = this.cboUsers.DropDownList.GetValue("Email").ToString();
                }
                catch
                {
                }
                return str;
            }
        }

        public string UserID
        {
            get
            {
                string str = "";
                // An empty selection yields an empty string rather than null.
                if (this.cboUsers.Value != null)
                {
                    str = this.cboUsers.Value.ToString();
                }
                return str;
            }
        }

        public string UserName
        {
            get
            {
                string str = "";
                if (this.cboUsers.Text != null)
                {
                    str = this.cboUsers.Text;
                }
                return str;
            }
        }
    }
}
