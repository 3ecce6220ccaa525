// Stand-in for ObjectListView's OLVExporter and ListViewPrinter: the rows shown, as CSV (quoted
// where needed, or always for CSVQ), tab-separated text or an HTML table; and printing them as a
// paged table with header, column headings and footer.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public class OLVExporter
    {
        public enum ExportFormat { TabSeparated, CSV, CSVQ, HTML }

        readonly ObjectListView olv;

        public OLVExporter(ObjectListView olv)
        {
            this.olv = olv;
            IncludeColumnHeaders = true;
        }

        public bool IncludeColumnHeaders { get; set; }

        /// <summary>Also export the columns not shown, in AllColumns' order after the shown ones.</summary>
        public bool IncludeHiddenColumns { get; set; }

        public string ExportTo(ExportFormat format)
        {
            List<OLVColumn> columns = olv.ColumnsInDisplayOrder.ToList();
            if (IncludeHiddenColumns) columns.AddRange(olv.AllColumns.Where(c => !columns.Contains(c)));
            var rows = new List<string[]>();
            if (IncludeColumnHeaders) rows.Add(columns.Select(c => c.Text).ToArray());
            foreach (OLVListItem item in olv.Items) rows.Add(columns.Select(c => c.GetStringValue(item.RowObject)).ToArray());

            var sb = new StringBuilder();
            if (format == ExportFormat.HTML)
            {
                sb.AppendLine("<html><body><table>");
                for (int r = 0; r < rows.Count; r++)
                {
                    string tag = IncludeColumnHeaders && r == 0 ? "th" : "td";
                    sb.Append("<tr>");
                    foreach (string v in rows[r]) sb.AppendFormat("<{0}>{1}</{0}>", tag, WebUtility.HtmlEncode(v));
                    sb.AppendLine("</tr>");
                }
                sb.AppendLine("</table></body></html>");
                return sb.ToString();
            }
            foreach (string[] row in rows)
            {
                if (format == ExportFormat.TabSeparated)
                    sb.AppendLine(string.Join("\t", row.Select(v => v.Replace('\t', ' ').Replace("\r", " ").Replace('\n', ' '))));
                else
                    sb.AppendLine(string.Join(",", row.Select(v => format == ExportFormat.CSVQ || v.IndexOfAny(new[] { ',', '"', '\r', '\n' }) >= 0
                        ? "\"" + v.Replace("\"", "\"\"") + "\"" : v)));
            }
            return sb.ToString();
        }
    }

    /// <summary>How one block of a printed list looks: its font, text and background.</summary>
    public class BlockFormat
    {
        public BlockFormat()
        {
            Font = new Font("Tahoma", 9);
            TextBrush = Brushes.Black;
        }

        public Font Font { get; set; }
        public Brush TextBrush { get; set; }
        public Brush BackgroundBrush { get; set; }

        public static BlockFormat Header(Font font) { return new BlockFormat { Font = font }; }
        public static BlockFormat Footer() { return new BlockFormat { Font = new Font("Tahoma", 8, FontStyle.Italic) }; }
        public static BlockFormat GroupHeader() { return new BlockFormat { Font = new Font("Tahoma", 10, FontStyle.Bold) }; }
        public static BlockFormat ListHeader(Font font) { return new BlockFormat { Font = font, BackgroundBrush = Brushes.LightGray }; }
    }

    /// <summary>Prints the rows of ListView as shown: Header on each page, then the column headings and rows, Footer with the page number.</summary>
    public class ListViewPrinter : PrintDocument
    {
        int nextRow, page;

        public ListViewPrinter()
        {
            ListFont = new Font("Tahoma", 9);
            ListGridPen = Pens.DarkGray;
        }

        public ObjectListView ListView { get; set; }
        public string Header { get; set; }
        public string Footer { get; set; }
        public BlockFormat CellFormat { get; set; }
        public Font ListFont { get; set; }
        public Pen ListGridPen { get; set; }
        public BlockFormat HeaderFormat { get; set; }
        public BlockFormat FooterFormat { get; set; }
        /// <summary>
        /// Never read in this stub: rows print as one flat list, with no group headers.
        /// ListViewPrinter uses this format for the header of each group when the list shows
        /// groups.
        /// </summary>
        public BlockFormat GroupHeaderFormat { get; set; }
        public BlockFormat ListHeaderFormat { get; set; }
        public Font WatermarkFont { get; set; }
        public Color WatermarkColor { get; set; }
        public string Watermark { get; set; }

        public void PrintWithDialog()
        {
            using (var dlg = new PrintDialog { Document = this, UseEXDialog = true })
                if (dlg.ShowDialog() == DialogResult.OK) Print();
        }

        /// <summary>Shows the pages drawn at 100 dpi on Letter paper; drawn here, so no printer is needed.</summary>
        public void PrintPreview()
        {
            // The pages are drawn at a fixed Letter size with one-inch margins, whatever
            // DefaultPageSettings holds. Print and PrintWithDialog go through PrintDocument, which
            // takes the page size and margins from the page settings, so the preview may differ
            // from the printed pages.
            using (var form = new Form { Text = DocumentName, Width = 900, Height = 700, StartPosition = FormStartPosition.CenterParent })
            {
                var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoScroll = true, FlowDirection = FlowDirection.TopDown, WrapContents = false };
                foreach (Bitmap page in RenderPages()) panel.Controls.Add(new PictureBox { Image = page, SizeMode = PictureBoxSizeMode.AutoSize, BorderStyle = BorderStyle.FixedSingle });
                form.Controls.Add(panel);
                form.ShowDialog();
                foreach (PictureBox pb in panel.Controls) pb.Image.Dispose();
            }
        }

        /// <summary>Each page as it would print, 1/100 inch to the pixel, with one-inch margins.</summary>
        List<Bitmap> RenderPages()
        {
            var pages = new List<Bitmap>();
            OnBeginPrint(new PrintEventArgs());
            PrintPageEventArgs e;
            do
            {
                var bmp = new Bitmap(850, 1100);
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    g.Clear(Color.White);
                    e = new PrintPageEventArgs(g, new Rectangle(100, 100, 650, 900), new Rectangle(0, 0, 850, 1100), null);
                    OnPrintPage(e);
                }
                pages.Add(bmp);
            } while (e.HasMorePages && !e.Cancel);
            OnEndPrint(new PrintEventArgs());
            return pages;
        }

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            nextRow = 0;
            page = 0;
            base.OnBeginPrint(e);
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            Graphics g = e.Graphics;
            Rectangle m = e.MarginBounds;
            float y = m.Top;
            page++;
            y += Block(g, HeaderFormat, Header ?? DocumentName, m.Left, y, m.Width);
            List<OLVColumn> columns = ListView == null ? new List<OLVColumn>() : ListView.ColumnsInDisplayOrder.ToList();
            float total = Math.Max(1, columns.Sum(c => c.Width));
            float[] widths = columns.Select(c => c.Width * m.Width / total).ToArray();
            float rowHeight = ListFont.GetHeight(g) + 4;
            y += Row(g, ListHeaderFormat != null ? ListHeaderFormat.Font : ListFont, ListHeaderFormat != null ? ListHeaderFormat.BackgroundBrush : null,
                columns.Select(c => c.Text).ToArray(), widths, m.Left, y);
            float footerHeight = (FooterFormat ?? new BlockFormat()).Font.GetHeight(g) + 6;
            int count = ListView == null ? 0 : ListView.Items.Count;
            while (nextRow < count && y + rowHeight <= m.Bottom - footerHeight)
            {
                var item = (OLVListItem)ListView.Items[nextRow++];
                y += Row(g, ListFont, CellFormat != null ? CellFormat.BackgroundBrush : null,
                    columns.Select(c => c.GetStringValue(item.RowObject)).ToArray(), widths, m.Left, y);
            }
            Block(g, FooterFormat, (string.IsNullOrEmpty(Footer) ? "" : Footer + "  ") + "Page " + page, m.Left, m.Bottom - footerHeight, m.Width);
            if (WatermarkFont != null && !string.IsNullOrEmpty(Watermark) && WatermarkColor != Color.Empty)
                using (var b = new SolidBrush(Color.FromArgb(60, WatermarkColor)))
                    g.DrawString(Watermark, WatermarkFont, b, m, new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center });
            e.HasMorePages = nextRow < count;
        }

        float Block(Graphics g, BlockFormat f, string text, float x, float y, float width)
        {
            f = f ?? new BlockFormat();
            float h = f.Font.GetHeight(g) + 6;
            var r = new RectangleF(x, y, width, h);
            if (f.BackgroundBrush != null) g.FillRectangle(ScaledBrush(f.BackgroundBrush, r), r);
            g.DrawString(text ?? string.Empty, f.Font, f.TextBrush ?? Brushes.Black, r, new StringFormat { LineAlignment = StringAlignment.Center });
            return h;
        }

        float Row(Graphics g, Font font, Brush back, string[] cells, float[] widths, float x, float y)
        {
            float h = font.GetHeight(g) + 4;
            for (int i = 0; i < cells.Length; i++)
            {
                var r = new RectangleF(x, y, widths[i], h);
                if (back != null) g.FillRectangle(back, r);
                g.DrawString(cells[i], font, Brushes.Black, RectangleF.Inflate(r, -2, -1), new StringFormat { Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap });
                if (ListGridPen != null) g.DrawRectangle(ListGridPen, r.X, r.Y, r.Width, r.Height);
                x += widths[i];
            }
            return h;
        }

        /// <summary>A gradient made for a unit square is stretched over the block it fills.</summary>
        static Brush ScaledBrush(Brush brush, RectangleF r)
        {
            var lg = brush as System.Drawing.Drawing2D.LinearGradientBrush;
            if (lg == null) return brush;
            var copy = (System.Drawing.Drawing2D.LinearGradientBrush)lg.Clone();
            copy.ResetTransform();
            copy.ScaleTransform(r.Width / Math.Max(1, lg.Rectangle.Width), r.Height / Math.Max(1, lg.Rectangle.Height));
            copy.TranslateTransform(r.X, r.Y, System.Drawing.Drawing2D.MatrixOrder.Append);
            return copy;
        }
    }
}
