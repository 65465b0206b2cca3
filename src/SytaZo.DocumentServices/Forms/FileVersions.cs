/*
 * Shows the stored versions of one item in a ucVersions list under a ribbon, and opens a selected
 * version outside the application. A caller constructs the form and then calls InitForm, which
 * sets the list's type and ID, adjusts the ribbon for that type and shows the window. Every ribbon
 * command arrives through one CommandClick handler, which picks the action by the command's Key.
 * The document commands read the version's bytes from Cache, write them to a temporary .dot file
 * and hand that file, or a PDF converted from it, to the shell. Cache.CurrVersion is shared state
 * that the handler switches off and back on around each command.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Diagnostics;
using System.Windows.Forms;

using SytaZo.SystemFramework;
using SytaZo.SystemFramework.Helper;
using License = SytaZo.SystemFramework.Helper.License;
using Janus.Windows.Ribbon;
using Aspose.Words;

namespace SytaZo.DocumentServices.Forms
{
	public class FileVersions : Form
	{

        private Janus.Windows.Ribbon.Ribbon ribbon1;
        private Janus.Windows.Ribbon.RibbonTab ribbonTab1;
        private Janus.Windows.Ribbon.RibbonGroup grpForms;
        private Janus.Windows.Ribbon.ButtonCommand btnFillinForm;
        private Janus.Windows.Ribbon.ButtonCommand btnFormDesign;
        private Janus.Windows.Ribbon.RibbonGroup grpView;
        private Janus.Windows.Ribbon.ButtonCommand btnRefresh;
        /// <summary>
        /// Its FileType and ID decide which versions are listed, and its SelectedFileID is the
        /// version the document commands open.
        /// </summary>
        private SytaZo.DocumentServices.UserControls.ucVersions ucVersions1;
		internal Panel pnlFooter;
        private Janus.Windows.EditControls.UIButton btnCancel;
        private Janus.Windows.Ribbon.RibbonGroup grpDocument;
        private Janus.Windows.Ribbon.ButtonCommand mnuDocumentOpenAsPDF;
        private Janus.Windows.Ribbon.ButtonCommand mnuDocumentOpenAsDoc;
        private System.ComponentModel.IContainer components = null;

		public FileVersions()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

        /// <summary>
        /// User items hide the form group and Form items hide the document group. Opening as a
        /// template needs online admin rights. The window is shown modeless.
        /// </summary>
        public void InitForm(String ID, UserControls.ucVersions.FileTypes filetype)
        {

            // FileType is assigned first and ID last, so the type and ribbon state are settled
            // before the list receives its ID.
            ucVersions1.FileType = filetype;
            if(filetype == UserControls.ucVersions.FileTypes.User)
                grpForms.Visible = false;

            if (filetype == UserControls.ucVersions.FileTypes.Form)
                grpDocument.Visible = false;

            // Only the Doc command depends on this check; Open as PDF stays enabled for every
            // user.
            if(!License.License.isOnlineAdmin)
                mnuDocumentOpenAsDoc.Enabled = false;

            ucVersions1.ID = ID;
            this.Show();
        }

		private void btnCancel_Click(object sender, System.EventArgs e)
		{

			Close();
		}

        private void ribbon1_CommandClick(object sender, Janus.Windows.Ribbon.CommandEventArgs e)
        {
            try
            {
                // CurrVersion is false only while a ribbon command runs. The finally block sets it
                // back to true even if opening a document throws.
                Cache.CurrVersion = false;
                // Each case string matches the Key given to a ButtonCommand in
                // InitializeComponent; a key with no case does nothing here.
                switch (e.Command.Key)
                {
                    case "DocumentOpenAsPDF":
                        UserDocumentOpen(true,ucVersions1.SelectedFileID);
                        break;

                    case "DocumentOpenAsDoc":
                        UserDocumentOpen(false,ucVersions1.SelectedFileID);
                        break;

                    case "Refresh":
                        // Assigning the ID to itself is what refreshes the list. This works only
                        // if the ucVersions ID setter reloads even when the value is unchanged.
                        ucVersions1.ID = ucVersions1.ID;
                        break;
                }
            }
            finally
            {
                Cache.CurrVersion = true;
            }
        }

        private void UserDocumentOpen(bool isPDF,string id)
        {

            // If Cache returns null, the method returns without writing a file or starting a
            // process.
            byte[] userDocument = Cache.UserDocumentGet(id);

            string tempFileNameDoc = FileManager.getTempSaveName(".dot");

            if (userDocument != null)
            {

                // FileMode.Create replaces any existing file with that name, and the whole byte
                // array is written in one call.
                FileStream fsDoc = new FileStream(tempFileNameDoc, System.IO.FileMode.Create);
                fsDoc.Write(userDocument, 0, userDocument.Length);
                fsDoc.Close();
                
            }
            else
                return;

            ProcessStartInfo ps = new ProcessStartInfo();

            if (isPDF)
            {
                // Converts the saved template into a second temporary file as PDF, which the
                // default viewer for .pdf then opens.
                Aspose.Words.Document doc = new Aspose.Words.Document(tempFileNameDoc);
                string tempFileNamePDF = FileManager.getTempSaveName(".pdf");
                // The Aspose.Words Document loads the .dot written above, so it must be saved and
                // closed before this point.
                doc.Save(tempFileNamePDF, Aspose.Words.SaveFormat.Pdf);

                ps.FileName = tempFileNamePDF;
            }
            else
            {
                // The shell verb "new" on a .dot file starts a new document from the template
                // rather than opening the template itself for editing.
                ps.Verb="new";
                ps.FileName = tempFileNameDoc;
            }

            // Starts the application the shell finds for the file and returns without waiting for
            // it to exit.
            Process.Start(ps);

        }

        private void btnCancel_Click_1(object sender, System.EventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            // components holds designer-created components and is null when none were added.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Until InitForm runs, the designer leaves ucVersions1 with FileType Form and a null ID.
        /// The ribbon's CommandClick is wired to ribbon1_CommandClick, and the Close button's Click
        /// to btnCancel_Click_1.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FileVersions));
            this.ribbon1 = new Janus.Windows.Ribbon.Ribbon();
            this.ribbonTab1 = new Janus.Windows.Ribbon.RibbonTab();
            this.grpForms = new Janus.Windows.Ribbon.RibbonGroup();
            this.btnFillinForm = new Janus.Windows.Ribbon.ButtonCommand();
            this.btnFormDesign = new Janus.Windows.Ribbon.ButtonCommand();
            this.grpDocument = new Janus.Windows.Ribbon.RibbonGroup();
            this.mnuDocumentOpenAsPDF = new Janus.Windows.Ribbon.ButtonCommand();
            this.mnuDocumentOpenAsDoc = new Janus.Windows.Ribbon.ButtonCommand();
            this.grpView = new Janus.Windows.Ribbon.RibbonGroup();
            this.btnRefresh = new Janus.Windows.Ribbon.ButtonCommand();
            this.pnlFooter = new System.Windows.Forms.Panel();
            this.btnCancel = new Janus.Windows.EditControls.UIButton();
            this.ucVersions1 = new SytaZo.DocumentServices.UserControls.ucVersions();
            ((System.ComponentModel.ISupportInitialize)(this.ribbon1)).BeginInit();
            this.pnlFooter.SuspendLayout();
            this.SuspendLayout();
            // 
            // ribbon1
            // 
            this.ribbon1.ControlBoxMenu.SuperTipSettings.ImageListProvider = this.ribbon1.ControlBoxMenu;
            this.ribbon1.Location = new System.Drawing.Point(0, 0);
            this.ribbon1.Name = "ribbon1";
            this.ribbon1.Size = new System.Drawing.Size(766, 146);
            this.ribbon1.SuperTipComponent.AutoPopDelay = 2000;
            this.ribbon1.SuperTipComponent.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbon1.SuperTipComponent.ImageList = null;
            this.ribbon1.TabIndex = 0;
            this.ribbon1.Tabs.AddRange(new Janus.Windows.Ribbon.RibbonTab[] {
            this.ribbonTab1});
            this.ribbon1.CommandClick += new Janus.Windows.Ribbon.CommandEventHandler(this.ribbon1_CommandClick);
            // 
            // ribbonTab1
            // 
 
            this.ribbonTab1.Groups.AddRange(new Janus.Windows.Ribbon.RibbonGroup[] {
            this.grpForms,
            this.grpDocument,
            this.grpView});
            this.ribbonTab1.Key = "ribbonTab1";
            this.ribbonTab1.Name = "ribbonTab1";
            this.ribbonTab1.Text = "Forms";
            // 
            // grpForms
            // 
            this.grpForms.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
            this.btnFillinForm,
            this.btnFormDesign});
            this.grpForms.DialogButtonSuperTipSettings.ImageListProvider = this.grpForms;
            this.grpForms.ImageKey = "";
            this.grpForms.Key = "Forms";
            this.grpForms.Name = "grpForms";
            this.grpForms.SuperTipSettings.ImageListProvider = this.grpForms;
            this.grpForms.Text = "Forms";
            // 
            // btnFillinForm
            // 
            this.btnFillinForm.Image = ((System.Drawing.Image)(resources.GetObject("btnFillinForm.Image")));
            this.btnFillinForm.Key = "AssembleQFile";
            this.btnFillinForm.Name = "btnFillinForm";
            this.btnFillinForm.SuperTipSettings.ImageListProvider = this.btnFillinForm;
            this.btnFillinForm.Text = "Fill-In this Version";
            // 
            // btnFormDesign
            // 
            this.btnFormDesign.Key = "DesignQFile";
            this.btnFormDesign.LargeImage = ((System.Drawing.Image)(resources.GetObject("btnFormDesign.LargeImage")));
            this.btnFormDesign.Name = "btnFormDesign";
            this.btnFormDesign.SuperTipSettings.ImageListProvider = this.btnFormDesign;
            this.btnFormDesign.Text = "Design this Version";
            // 
            // grpDocument
            // 
            this.grpDocument.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
            this.mnuDocumentOpenAsPDF,
            this.mnuDocumentOpenAsDoc});
            this.grpDocument.DialogButtonSuperTipSettings.ImageListProvider = this.grpDocument;
            this.grpDocument.Key = "Documents";
            this.grpDocument.Name = "grpDocument";
            this.grpDocument.SuperTipSettings.ImageListProvider = this.grpDocument;
            this.grpDocument.Text = "Documents";
            // 
            // mnuDocumentOpenAsPDF
            // 
            this.mnuDocumentOpenAsPDF.Key = "DocumentOpenAsPDF";
            this.mnuDocumentOpenAsPDF.LargeImage = ((System.Drawing.Image)(resources.GetObject("mnuDocumentOpenAsPDF.LargeImage")));
            this.mnuDocumentOpenAsPDF.Name = "mnuDocumentOpenAsPDF";
            this.mnuDocumentOpenAsPDF.SuperTipSettings.ImageListProvider = this.mnuDocumentOpenAsPDF;
            this.mnuDocumentOpenAsPDF.Text = "Open as PDF";
            // 
            // mnuDocumentOpenAsDoc
            // 
            this.mnuDocumentOpenAsDoc.Key = "DocumentOpenAsDoc";
            this.mnuDocumentOpenAsDoc.LargeImage = ((System.Drawing.Image)(resources.GetObject("mnuDocumentOpenAsDoc.LargeImage")));
            this.mnuDocumentOpenAsDoc.Name = "mnuDocumentOpenAsDoc";
            this.mnuDocumentOpenAsDoc.SuperTipSettings.ImageListProvider = this.mnuDocumentOpenAsDoc;
            this.mnuDocumentOpenAsDoc.Text = "Open as Doc";
            // 
            // grpView
            // 
            this.grpView.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
            this.btnRefresh});
            this.grpView.DialogButtonSuperTipSettings.ImageListProvider = this.grpView;
            this.grpView.ImageKey = "";
            this.grpView.Key = "View";
            this.grpView.Name = "grpView";
            this.grpView.SuperTipSettings.ImageListProvider = this.grpView;
            this.grpView.Text = "View";
            // 
            // btnRefresh
            // 
            this.btnRefresh.Image = ((System.Drawing.Image)(resources.GetObject("btnRefresh.Image")));
            this.btnRefresh.Key = "Refresh";
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.SuperTipSettings.ImageListProvider = this.btnRefresh;
            this.btnRefresh.Text = "Refresh";
            // 
            // pnlFooter
            // 
            this.pnlFooter.BackColor = System.Drawing.SystemColors.ControlLight;
            this.pnlFooter.Controls.Add(this.btnCancel);
            this.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlFooter.Location = new System.Drawing.Point(0, 514);
            this.pnlFooter.Name = "pnlFooter";
            this.pnlFooter.Size = new System.Drawing.Size(766, 32);
            this.pnlFooter.TabIndex = 10;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(688, 5);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 22);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "&Close";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click_1);
            // 
            // ucVersions1
            // 
            this.ucVersions1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucVersions1.FileType = SytaZo.DocumentServices.UserControls.ucVersions.FileTypes.Form;
            this.ucVersions1.ID = null;
            this.ucVersions1.Location = new System.Drawing.Point(0, 146);
            this.ucVersions1.Name = "ucVersions1";
            this.ucVersions1.Size = new System.Drawing.Size(766, 368);
            this.ucVersions1.TabIndex = 9;
            // 
            // FileVersions
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(766, 546);
            this.Controls.Add(this.ucVersions1);
            this.Controls.Add(this.pnlFooter);
            this.Controls.Add(this.ribbon1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FileVersions";
            this.Text = "FileVersions";
            ((System.ComponentModel.ISupportInitialize)(this.ribbon1)).EndInit();
            this.pnlFooter.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
