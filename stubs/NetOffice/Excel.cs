// Stand-in: the NetOffice Excel API members 004's Excel wrappers call (Excel can't be had here). Cells keep their
// values and formats in memory; SaveAs writes the sheets' values as tab-separated text.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace NetOffice.ExcelApi
{
    public class Workbook
    {
        private readonly List<Worksheet> _sheets = new() { new Worksheet("Feuil1") };

        public Sheets Worksheets => new(_sheets);
        public Sheets Sheets => new(_sheets);

        /// <summary>
        /// Empty body: saveChanges is ignored and nothing is saved or released.
        /// </summary>
        public void Close(object saveChanges) { }

        public void SaveAs(object fileName, object fileFormat = null)
            => File.WriteAllLines(System.Convert.ToString(fileName), _sheets.SelectMany(s => s.Lines()));
    }

    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> _sheets;
        internal Sheets(List<Worksheet> sheets) => _sheets = sheets;
        public int Count => _sheets.Count;
        public IEnumerator GetEnumerator() => _sheets.GetEnumerator();
    }

    public class Worksheet
    {
        private readonly Dictionary<(int, int), Range> _cells = new();

        internal Worksheet(string name) { Name = name; Cells = new Range(this, 0, 0); }

        public string Name { get; set; }
        /// <summary>Every cell of the sheet: index it by row and column.</summary>
        public Range Cells { get; }

        internal Range Cell(int row, int column)
            => _cells.TryGetValue((row, column), out Range r) ? r : _cells[(row, column)] = new Range(this, row, column);

        /// <summary>
        /// cell2 is ignored: the result is cell1 alone, or the whole sheet when cell1 is not a
        /// Range, where Excel spans cell1 to cell2.
        /// </summary>
        public Range Range(object cell1, object cell2) => cell1 as Range ?? Cells;

        internal IEnumerable<string> Lines()
            => _cells.Keys.GroupBy(k => k.Item1).OrderBy(g => g.Key).Select(g => string.Join("\t", g.OrderBy(k => k.Item2).Select(k => _cells[k].Value)));
    }

    public class Range
    {
        private readonly Worksheet _sheet;
        private readonly int _row, _column;

        internal Range(Worksheet sheet, int row, int column) { _sheet = sheet; _row = row; _column = column; }

        public Range this[object row, object column] => _sheet.Cell(System.Convert.ToInt32(row), System.Convert.ToInt32(column));

        public object Value { get; set; }
        public object Value2 { get => Value; set => Value = value; }
        /// <summary>
        /// Value as a string, with NumberFormat not applied, unlike Excel's displayed text.
        /// </summary>
        public object Text => System.Convert.ToString(Value);
        public object FormulaR1C1 { get; set; }
        public object Font { get; } = new object();
        public object NumberFormat { get; set; }
        public object NumberFormatLocal { get; set; }
        public object MergeCells { get; set; } = false;
        public object MergeArea => this;
        public object HorizontalAlignment { get; set; } = -4131;
        public object VerticalAlignment { get; set; } = -4107;

        public void Merge(object across = null) => MergeCells = true;
        public void UnMerge() => MergeCells = false;
    }
}
