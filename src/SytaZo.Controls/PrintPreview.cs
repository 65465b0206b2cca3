/*
 * Renders a PrintDocument into an on-screen preview without printing. Show calls the document's
 * protected OnBeginPrint, OnPrintPage and OnEndPrint steps by reflection, drawing each page on a
 * new white A4-sized bitmap and stacking the bitmaps top to bottom in a scrolling panel.
 */
namespace SytaZo.Forms
{
    using System;
    using System.Drawing;
    using System.Drawing.Printing;
    using System.Reflection;
    using System.Windows.Forms;

    /// <summary>
    /// A print-preview window: the document's pages, drawn on A4 sheets, one below the other.
    /// </summary>
    /// <remarks>
    /// The pages are drawn by the document's own BeginPrint, PrintPage and EndPrint steps on sheet
    /// images, not through PrintDocument.Print, which under Mono needs an installed printer.
    /// </remarks>
    public class PrintPreview : Form
    {
        /// <summary>
        /// A4 in hundredths of an inch, the unit PrintPageEventArgs bounds use: 8.27 by 11.69
        /// inches.
        /// </summary>
        private static readonly Rectangle Sheet = new Rectangle(0, 0, 827, 1169);
        /// <summary>
        /// An 80-unit margin on each side: 80 + 667 + 80 = 827 across and 80 + 1009 + 80 = 1169
        /// down.
        /// </summary>
        private static readonly Rectangle Margins = new Rectangle(80, 80, 667, 1009);
        private FlowLayoutPanel pnlPages;

        public PrintPreview()
        {
            this.pnlPages = new FlowLayoutPanel();
            this.pnlPages.AutoScroll = true;
            this.pnlPages.BackColor = SystemColors.AppWorkspace;
            this.pnlPages.Dock = DockStyle.Fill;
            this.pnlPages.FlowDirection = FlowDirection.TopDown;
            this.pnlPages.WrapContents = false;
            this.ClientSize = new Size(870, 700);
            this.Controls.Add(this.pnlPages);
            this.Text = "Print Preview";
        }

        public void Show(PrintDocument printDocument, IWin32Window owner)
        {
            this.pnlPages.Controls.Clear();
            Step(printDocument, "OnBeginPrint", new PrintEventArgs());
            PrintPageEventArgs page;
            // At least one sheet is always drawn; the loop goes on while the page handler sets
            // HasMorePages and has not set Cancel.
            do
            {
                Bitmap sheet = new Bitmap(Sheet.Width, Sheet.Height);
                using (Graphics g = Graphics.FromImage(sheet))
                {
                    g.Clear(Color.White);
                    page = new PrintPageEventArgs(g, Margins, Sheet, printDocument.DefaultPageSettings);
                    Step(printDocument, "OnPrintPage", page);
                }
                PictureBox pic = new PictureBox();
                pic.Image = sheet;
                pic.Size = sheet.Size;
                pic.Margin = new Padding(10);
                this.pnlPages.Controls.Add(pic);
            }
            while (page.HasMorePages && !page.Cancel);
            Step(printDocument, "OnEndPrint", new PrintEventArgs());
            this.Show(owner);
        }

        private static void Step(PrintDocument printDocument, string name, EventArgs e)
        {
            // The On* methods raise the matching events, so handlers attached to printDocument run
            // just as they would in a real print.
            typeof(PrintDocument).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(printDocument, new object[] { e });
        }
    }
}
