// Stand-in for the report component's XlsExport (section-report Excel export), written for this project.
// Writes the laid-out pages to one .xls sheet with NPOI: every text item goes to the cell of its position
// (columns from the distinct left edges, rows from the distinct top edges); pages follow one another,
// with a page break between them when Pagination is set.
using System;
using System.Collections.Generic;
using System.IO;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using NPOI.HSSF.UserModel;

namespace GrapeCity.ActiveReports.Export.Excel.Section
{
    public partial class XlsExport
    {
        public bool Pagination { get; set; }
        public int Tweak { get; set; }

        public void Export(SectionDocument document, string filePath) => Write(document.Pages, filePath);

        public void Export(PageDocument document, string filePath) => Write(document.Render(), filePath);

        private static float Key(float mm) => (float)Math.Round(mm * 2) / 2; // half-millimetre grid

        private void Write(PagesCollection pages, string filePath)
        {
            var lefts = new SortedSet<float>();
            for (int i = 0; i < pages.Count; i++)
                foreach (var t in pages[i].Items) lefts.Add(Key(t.Left));
            var cols = new List<float>(lefts);

            var book = new HSSFWorkbook();
            var sheet = book.CreateSheet("Sheet1");
            for (int c = 0; c < cols.Count; c++)
            {
                float next = c + 1 < cols.Count ? cols[c + 1] : cols[c] + 20f;
                sheet.SetColumnWidth(c, Math.Min(255 * 256, (int)((next - cols[c]) / 2f * 256) + 1));
            }
            int rowBase = 0;
            for (int i = 0; i < pages.Count; i++)
            {
                var tops = new SortedSet<float>();
                foreach (var t in pages[i].Items) tops.Add(Key(t.Top));
                var rows = new List<float>(tops);
                for (int r = 0; r < rows.Count; r++)
                {
                    var row = sheet.CreateRow(rowBase + r);
                    float next = r + 1 < rows.Count ? rows[r + 1] : rows[r] + 5f;
                    row.HeightInPoints = Math.Max(1f, (next - rows[r]) * 72f / 25.4f);
                }
                foreach (var t in pages[i].Items)
                {
                    if (t.Text.Length == 0) continue;
                    var row = sheet.GetRow(rowBase + rows.IndexOf(Key(t.Top)));
                    int c = cols.IndexOf(Key(t.Left));
                    var cell = row.GetCell(c) ?? row.CreateCell(c);
                    cell.SetCellValue(cell.StringCellValue.Length > 0 ? cell.StringCellValue + " " + t.Text : t.Text);
                }
                rowBase += rows.Count;
                if (Pagination && i + 1 < pages.Count) sheet.SetRowBreak(rowBase - 1);
            }
            using (var fs = new FileStream(filePath, FileMode.Create, FileAccess.Write))
                book.Write(fs);
        }
    }
}
