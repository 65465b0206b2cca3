/*
 * Shows the version history of one file in a docked grid. Setting ID stores it and immediately
 * fetches versions from one of two server services, chosen by FileType: Form uses Library.asmx and
 * User uses User.asmx. FileType must therefore be set before ID, because changing it afterwards
 * does not reload anything. Both load paths encrypt the ID, request a DataSet, and bind the grid
 * only when the reply holds a FileVersions table.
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

    public class ucVersions : UserControl
    {
        private IContainer components = null;
        private Janus.Windows.GridEX.GridEX grdMain = null;
        private string _ID;
        /// <summary>
        /// Defaults to Form, so an ID set without first choosing a type loads from the library
        /// service.
        /// </summary>
        private FileTypes _FileType = FileTypes.Form;

        public ucVersions()
        {
            this.InitializeComponent();
        }

        private void FileVersionsLoad(string ID)
        {
            // A null ID skips the request and leaves the grid's current rows showing.
            if (ID != null)
            {
                Qualetra.Library.Library library = new Qualetra.Library.Library();
                library.Proxy = WebProxy.GetDefaultProxy();
                library.Proxy.Credentials = CredentialCache.DefaultCredentials;
                library.Credentials = CredentialCache.DefaultCredentials;
                library.Url = General.Default.Server + "/Library.asmx";
                ID = Encryption.Encrypt.Encrypt64(ID, Encryption.Keys.KeySytaZoWebServices).ToString();
                DataSet set = library.FileVersionsGet(ID, License.EncryptedUser);
                // If the reply lacks a FileVersions table, the grid keeps its previous binding.
                // The data member is set before the source so the grid binds straight to that
                // table.
                if (set.Tables.Contains("FileVersions"))
                {
                    this.grdMain.DataMember = "FileVersions";
                    this.grdMain.DataSource = set;
                }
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
            Janus.Windows.GridEX.GridEXLayout gridLayout1 = new Janus.Windows.GridEX.GridEXLayout();
            Janus.Windows.Common.Layouts.JanusLayoutReference reference1 = new Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column0.Image");
            ComponentResourceManager manager = new ComponentResourceManager(typeof(ucVersions));
            this.grdMain = new Janus.Windows.GridEX.GridEX();
            ((ISupportInitialize)this.grdMain).BeginInit();
            base.SuspendLayout();
            reference1.Instance = manager.GetObject("grdMain_DesignTimeLayout_Reference_0.Instance");
            gridLayout1.LayoutReferences.AddRange(new Janus.Windows.Common.Layouts.JanusLayoutReference[] { reference1 });
            gridLayout1.LayoutString = manager.GetString("grdMain_DesignTimeLayout.LayoutString");
            this.grdMain.DesignTimeLayout = gridLayout1;
            this.grdMain.Dock = DockStyle.Fill;
            this.grdMain.Font = new Font("Microsoft Sans Serif", 8.25f);
            this.grdMain.GridLines = Janus.Windows.GridEX.GridLines.Vertical;
            this.grdMain.Location = new Point(0, 0);
            this.grdMain.Name = "grdMain";
            this.grdMain.Size = new Size(725, 434);
            this.grdMain.TabIndex = 0;
            this.grdMain.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2007;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.grdMain);
            base.Name = "ucVersions";
            base.Size = new Size(725, 434);
            ((ISupportInitialize)this.grdMain).EndInit();
            base.ResumeLayout(false);
        }

        private void UserFileVersionsLoad(string ID)
        {
            if (ID != null)
            {
                // Same flow as FileVersionsLoad, but against the User.asmx endpoint and its
                // FileVersionsGet call.
                Qualetra.User.User user = new Qualetra.User.User();
                user.Proxy = WebProxy.GetDefaultProxy();
                user.Proxy.Credentials = CredentialCache.DefaultCredentials;
                user.Credentials = CredentialCache.DefaultCredentials;
                user.Url = General.Default.Server + "/User.asmx";
                ID = Encryption.Encrypt.Encrypt64(ID, Encryption.Keys.KeySytaZoWebServices).ToString();
                DataSet set = user.FileVersionsGet(ID, License.EncryptedUser);
                if (set.Tables.Contains("FileVersions"))
                {
                    this.grdMain.DataMember = "FileVersions";
                    this.grdMain.DataSource = set;
                }
            }
        }

        public FileTypes FileType
        {
            get
            {
                return this._FileType;
            }
            set
            {
                // Only stores the value; the grid is refreshed on the next ID assignment, not
                // here.
                this._FileType = value;
            }
        }

        public string ID
        {
            get
            {
                return this._ID;
            }
            set
            {
                // The value is stored even when it is null or no load happens, so the getter
                // returns the last assignment.
                this._ID = value;
                // Any other FileTypes value would store the ID without loading; only Form and User
                // exist.
                switch (this.FileType)
                {
                    case FileTypes.Form:
                        this.FileVersionsLoad(value);
                        break;

                    case FileTypes.User:
                        this.UserFileVersionsLoad(value);
                        break;
                }
            }
        }

        /// <summary>
        /// Reads the ID column of the grid's current row; "" when there is none.
        /// </summary>
        public string SelectedFileID
        {
            get
            {
                return Convert.ToString(this.grdMain.GetValue("ID"));
            }
        }

        public enum FileTypes
        {
            Form,
            User
        }
    }
}
