// Stand-in for the Janus GridEX print document (Janus.Windows.GridEx.v3.dll), which no registry
// serves: it prints the visible columns of its grid's rows as a plain table, page after page.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;

namespace Janus.Windows.GridEX
{
    public class GridEXPrintDocument : PrintDocument
    {
        int next;

        public GridEX GridEX { get; set; }

        public bool PrintHierarchical { get; set; }

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            base.OnBeginPrint(e);
            next = 0;
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            // Columns are picked by Visible alone; this stub never reads a column's PrintMode, so
            // a column set to Never still prints, unlike the Janus GridEX, which leaves it out.
            GridEXColumn[] columns = GridEX.Root == null ? new GridEXColumn[0] : GridEX.Root.Columns.Where(c => c.Visible).ToArray();
            IList rows = GridEX.source == null ? new object[0] : GridEX.source.List;
            Rectangle area = e.MarginBounds;
            float width = area.Width / (float)Math.Max(columns.Length, 1);
            float height = GridEX.Font.GetHeight(e.Graphics) + 4;
            float y = area.Top;
            using (var bold = new Font(GridEX.Font, FontStyle.Bold))
                for (int i = 0; i < columns.Length; i++)
                    e.Graphics.DrawString(columns[i].Caption, bold, Brushes.Black, new RectangleF(area.Left + i * width, y, width, height));
            for (y += height; next < rows.Count && y + height <= area.Bottom; next++, y += height)
            {
                e.Graphics.DrawLine(Pens.Gray, area.Left, y, area.Right, y);
                for (int i = 0; i < columns.Length; i++)
                    e.Graphics.DrawString(Convert.ToString(GridEX.ValueOf(rows[next], columns[i].Key)), GridEX.Font, Brushes.Black,
                        new RectangleF(area.Left + i * width, y + 2, width, height));
            }
            e.HasMorePages = next < rows.Count;
        }
    }
}
