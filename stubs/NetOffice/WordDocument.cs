// Stand-in: NetOffice.WordApi.Document and the objects 004 reaches through it (Word can't be had here). The document
// is its text in memory (paragraphs end with '\r', table cells with '\a', table rows with "\a\r"); bookmarks, form
// fields and table cells are spans of that text kept in step with every edit.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using NetOffice.OfficeApi.Enums;
using NetOffice.WordApi.Enums;

namespace NetOffice.WordApi
{
    internal sealed class Span
    {
        internal string Name;
        internal int Start, End;
        internal Span(string name, int start, int end) { Name = name; Start = start; End = end; }
    }

    public class Document : System.IDisposable
    {
        internal readonly StringBuilder Body = new();
        /// <summary>Toutes les positions suivies lors des modifications (signets, champs, cellules).</summary>
        internal readonly List<Span> Spans = new();
        internal readonly List<Span> BookmarkSpans = new();
        internal readonly List<Span> FieldSpans = new();
        internal readonly List<Table> TableList = new();

        internal Document(Application app, string fullName)
        {
            Application = app;
            FullName = fullName;
            Bookmarks = new Bookmarks(this);
            FormFields = new FormFields(this);
            StoryRanges = new StoryRanges(this);
        }

        public Application Application { get; }
        public string FullName { get; private set; }
        public string Name => Path.GetFileName(FullName);
        public Bookmarks Bookmarks { get; }
        public FormFields FormFields { get; }
        public StoryRanges StoryRanges { get; }
        public Styles Styles { get; } = new();
        public Shapes Shapes { get; } = new();
        public PageSetup PageSetup { get; } = new();

        public void Select() => Application.Selection.Set(this, 0, Body.Length, null, 0, 0);

        /// <summary>Writes the filled text as plain text; the document then bears the new name, as in Word.</summary>
        public void SaveAs(object fileName)
        {
            string path = Path.GetFullPath(System.Convert.ToString(fileName));
            File.WriteAllText(path, WordOutput.PlainText(this), Encoding.UTF8);
            FullName = path;
        }

        /// <summary>
        /// exportFormat, openAfterExport and optimizeFor are ignored: wdExportFormatXPS also goes
        /// to WritePdf, where Word writes an XPS file.
        /// </summary>
        public void ExportAsFixedFormat(string outputFileName, WdExportFormat exportFormat, bool openAfterExport, WdExportOptimizeFor optimizeFor)
            => WordOutput.WritePdf(this, outputFileName);

        /// <summary>
        /// background is ignored; the document goes to WordOutput.Print with the application's
        /// ActivePrinter.
        /// </summary>
        public void PrintOut(object background) => WordOutput.Print(this, Application.ActivePrinter);

        /// <summary>
        /// saveChanges is ignored and nothing is written; the document is only dropped from
        /// Documents, where Word saves or discards changes as asked.
        /// </summary>
        public void Close(object saveChanges) => Application.Documents.Remove(this);

        public void Dispose() { }

        /// <summary>
        /// Replaces [start, end) by text and moves every span: a span starting at an insertion point grows with it,
        /// unless shift is set (the text goes before it).
        /// </summary>
        internal void Edit(int start, int end, string text, bool shift)
        {
            int delta = text.Length - (end - start);
            Body.Remove(start, end - start).Insert(start, text);
            foreach (Span s in Spans)
            {
                int a = s.Start, b = s.End;
                s.Start = (a > start && a >= end) || (shift && a == start && start == end) ? a + delta : a > start ? start : a;
                s.End = b >= end ? b + delta : b > start ? start + text.Length : b;
                if (s.End < s.Start) s.End = s.Start;
            }
        }

        internal Span Track(List<Span> list, string name, int start, int end)
        {
            Span s = new(name, start, end);
            list?.Add(s);
            Spans.Add(s);
            return s;
        }
    }

    public class Range
    {
        private readonly Document _doc;

        internal Range(Document doc, int start, int end) { _doc = doc; Start = start; End = end; }

        public int Start { get; private set; }
        public int End { get; private set; }

        public string Text
        {
            get => _doc.Body.ToString(Start, End - Start);
            set { _doc.Edit(Start, End, value ?? string.Empty, false); End = Start + (value ?? string.Empty).Length; }
        }

        public void SetRange(int start, int end) { Start = start; End = end; }

        /// <summary>No shape is kept in memory.</summary>
        public ShapeRange ShapeRange => null;

        public Tables Tables => new(_doc.TableList.Where(t => t.Start < End && t.End > Start).ToList());
    }

    public class Bookmark
    {
        private readonly Document _doc;
        private readonly Span _span;
        internal Bookmark(Document doc, Span span) { _doc = doc; _span = span; }
        /// <summary>
        /// Fixed value: every bookmark reports the main text story, since bookmarks are spans of
        /// Body only.
        /// </summary>
        public WdStoryType StoryType => WdStoryType.wdMainTextStory;
        public int Start => _span.Start;
        public Range Range => new(_doc, _span.Start, _span.End);
    }

    public class Bookmarks
    {
        private readonly Document _doc;
        internal Bookmarks(Document doc) => _doc = doc;

        /// <summary>
        /// index is always read as a name, so a number such as 1 looks for a bookmark named "1",
        /// where Word's Bookmarks also takes a 1-based position.
        /// </summary>
        public Bookmark this[object index]
            => new(_doc, _doc.BookmarkSpans.Find(s => s.Name == System.Convert.ToString(index)) ?? throw new COMException("No bookmark " + index));

        public Bookmark Add(string name, object range)
        {
            _doc.BookmarkSpans.RemoveAll(s => s.Name == name);
            Range r = (Range)range;
            return new Bookmark(_doc, _doc.Track(_doc.BookmarkSpans, name, r.Start, r.End));
        }
    }

    public class FormField
    {
        private readonly Document _doc;
        private readonly Span _span;
        internal FormField(Document doc, Span span) { _doc = doc; _span = span; }

        public string Result
        {
            get => _doc.Body.ToString(_span.Start, _span.End - _span.Start);
            set => _doc.Edit(_span.Start, _span.End, value ?? string.Empty, false);
        }
    }

    public class FormFields
    {
        private readonly Document _doc;
        internal FormFields(Document doc) => _doc = doc;

        /// <summary>
        /// As with Bookmarks, a numeric index is matched as a name, not as a 1-based position as in
        /// Word.
        /// </summary>
        public FormField this[object index]
            => new(_doc, _doc.FieldSpans.Find(s => s.Name == System.Convert.ToString(index)) ?? throw new COMException("No form field " + index));
    }

    public class StoryRanges
    {
        private readonly Document _doc;
        internal StoryRanges(Document doc) => _doc = doc;
        /// <summary>
        /// index is ignored: any story type gives the whole Body, where Word returns the header,
        /// footer or other story asked for.
        /// </summary>
        public Range this[WdStoryType index] => new(_doc, 0, _doc.Body.Length);
    }

    public class Styles
    {
        private readonly Dictionary<string, Style> _styles = new();

        /// <summary>
        /// Only styles made by Add are found; Word's built-in styles are not present, so asking for
        /// one throws here.
        /// </summary>
        public Style this[object index] => _styles.TryGetValue(System.Convert.ToString(index), out Style s) ? s : throw new COMException("No style " + index);

        public Style Add(string name) => _styles[name] = new Style(name);
    }

    public class Style
    {
        internal Style(string name) => NameLocal = name;
        public string NameLocal { get; }
        public Font Font { get; } = new();
    }

    public class Font
    {
        public string Name { get; set; }
        public float Size { get; set; }
        public int Bold { get; set; }
        public int Italic { get; set; }
        public WdUnderline Underline { get; set; }
    }

    public class PageSetup
    {
        public float HeaderDistance { get; set; } = 35.4f;
        public float FooterDistance { get; set; } = 35.4f;
        public float LeftMargin { get; set; } = 70.85f;
        public float RightMargin { get; set; } = 70.85f;
        public float TopMargin { get; set; } = 70.85f;
        public float BottomMargin { get; set; } = 70.85f;
    }

    /// <summary>No shape is kept in memory: every index fails as in Word for a missing member.</summary>
    public class Shapes
    {
        public Shape this[object index] => throw new COMException("No shape " + index);
    }

    public class Shape
    {
        public MsoTriState Visible { get; set; }
        /// <summary>
        /// Empty body: the shape's height is not changed.
        /// </summary>
        public void ScaleHeight(float factor, MsoTriState relativeToOriginalSize, MsoScaleFrom scale) { }
    }

    public class ShapeRange
    {
        public MsoTriState Visible { get; set; }
    }

    public class Tables
    {
        private readonly List<Table> _list;
        internal Tables(List<Table> list) => _list = list;
        public int Count => _list.Count;
        public Table this[int index] => index >= 1 && index <= _list.Count ? _list[index - 1] : throw new COMException("No table " + index);
    }

    /// <summary>A table: its rows of cell spans (1-based indexes, as in Word).</summary>
    public class Table
    {
        internal readonly Document Doc;
        internal readonly List<List<Span>> Grid = new();

        internal Table(Document doc) => Doc = doc;

        internal int Start => Grid[0][0].Start;
        internal int End => RowEnd(Grid.Count);
        internal int RowEnd(int row) => Grid[row - 1].Last().End + 2;

        public Rows Rows => new(this);
        public Columns Columns => new(this);

        internal void InsertRows(int below, int count)
        {
            int p = RowEnd(below), n = Grid[below - 1].Count;
            Doc.Edit(p, p, string.Concat(Enumerable.Repeat(new string('\a', n) + "\r", count)), true);
            for (int k = 0; k < count; k++)
                Grid.Insert(below + k, Enumerable.Range(0, n).Select(c => Doc.Track(null, null, p + k * (n + 1) + c, p + k * (n + 1) + c)).ToList());
        }

        internal void DeleteRow(int row)
        {
            Doc.Edit(Grid[row - 1][0].Start, RowEnd(row), string.Empty, false);
            Doc.Spans.RemoveAll(Grid[row - 1].Contains);
            Grid.RemoveAt(row - 1);
        }
    }

    public class Rows : IEnumerable<Row>
    {
        private readonly Table _table;
        internal Rows(Table table) => _table = table;
        public int Count => _table.Grid.Count;
        public Row this[int index] => index >= 1 && index <= Count ? new Row(_table, index) : throw new COMException("No row " + index);
        public IEnumerator<Row> GetEnumerator() => Enumerable.Range(1, Count).Select(i => new Row(_table, i)).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Row
    {
        private readonly Table _table;
        private readonly int _index;
        internal Row(Table table, int index) { _table = table; _index = index; }

        public Cells Cells => new(_table, _table.Grid[_index - 1]);
        public void Select() => _table.Doc.Application.Selection.Set(_table.Doc, _table.Grid[_index - 1][0].Start, _table.RowEnd(_index), _table, _index, 0);
        public void Delete() => _table.DeleteRow(_index);
    }

    public class Cells : IEnumerable<Cell>
    {
        private readonly Table _table;
        private readonly List<Span> _cells;
        internal Cells(Table table, List<Span> cells) { _table = table; _cells = cells; }
        public Cell this[int index] => index >= 1 && index <= _cells.Count ? new Cell(_table.Doc, _cells[index - 1]) : throw new COMException("No cell " + index);
        public IEnumerator<Cell> GetEnumerator() => _cells.Select(s => new Cell(_table.Doc, s)).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Cell
    {
        private readonly Document _doc;
        private readonly Span _span;
        internal Cell(Document doc, Span span) { _doc = doc; _span = span; }
        public void Select() => _doc.Application.Selection.Set(_doc, _span.Start, _span.End, null, 0, 0);
        internal void Clear() => _doc.Edit(_span.Start, _span.End, string.Empty, false);
    }

    public class Columns
    {
        private readonly Table _table;
        internal Columns(Table table) => _table = table;
        /// <summary>
        /// Any index is accepted; an out-of-range column fails only later through a cell index,
        /// where Word's Columns throws at once.
        /// </summary>
        public Column this[int index] => new(_table, index);
    }

    public class Column
    {
        private readonly Table _table;
        private readonly int _index;
        internal Column(Table table, int index) { _table = table; _index = index; }
        public void Select() => _table.Doc.Application.Selection.Set(_table.Doc, _table.Start, _table.End, _table, 0, _index);
    }
}
