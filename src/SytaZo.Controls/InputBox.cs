/*
 * A modal prompt for one line of text: the constructor builds the controls and sets the title,
 * then ShowInputBox fills the caption, prompt and default text and waits for OK or Cancel.
 */
namespace SytaZo.Controls
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// A small modal dialog that asks for one line of text.
    /// </summary>
    public class InputBox : Form
    {
        private Label lblCaption;
        private Label lblPrompt;
        private TextBox txtValue;
        private Button btnOK;
        private Button btnCancel;

        public InputBox(string title)
        {
            InitializeComponent();
            this.Text = title;
        }

        /// <summary>
        /// Shows the dialog with the given default text; returns the typed text, or "" when cancelled.
        /// </summary>
        public string ShowInputBox(string caption, string prompt, string defaultText)
        {
            this.lblCaption.Text = caption;
            this.lblPrompt.Text = prompt;
            this.txtValue.Text = defaultText;
            // Only OK or Enter returns the typed text; Cancel, Escape or the close box return "",
            // the same as an empty entry.
            if (this.ShowDialog() == DialogResult.OK)
                return this.txtValue.Text;
            return "";
        }

        private void InitializeComponent()
        {
            this.lblCaption = new Label();
            this.lblPrompt = new Label();
            this.txtValue = new TextBox();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblCaption.Font = new Font("Arial", 9.75F, FontStyle.Bold);
            this.lblCaption.Location = new Point(12, 9);
            this.lblCaption.Size = new Size(316, 20);
            this.lblPrompt.Location = new Point(12, 32);
            this.lblPrompt.Size = new Size(316, 20);
            this.txtValue.Location = new Point(12, 56);
            this.txtValue.Size = new Size(316, 20);
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Location = new Point(172, 86);
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.Text = "OK";
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(253, 86);
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "Cancel";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(340, 120);
            this.Controls.AddRange(new Control[] { this.lblCaption, this.lblPrompt, this.txtValue, this.btnOK, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
