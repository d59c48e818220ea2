// Stand-in: NetOffice.WordApi.Application, Documents and Selection (Word can't be had here). The application keeps
// its open documents in memory; `new Application()` or CreateObject("Word.Application") reach it.
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.IO;
using System.Runtime.InteropServices;

namespace NetOffice.WordApi
{
    [ProgId("Word.Application")]
    public class Application : System.IDisposable
    {
        public Application()
        {
            Documents = new Documents(this);
            Selection = new Selection();
            ActivePrinter = new PrinterSettings().PrinterName;
        }

        /// <summary>
        /// Only stores the value; no window is shown.
        /// </summary>
        public bool Visible { get; set; }
        public string ActivePrinter { get; set; }
        public Documents Documents { get; }
        public Selection Selection { get; }
        /// <summary>Le presse-papiers de Selection.Copy/Paste.</summary>
        internal string Clipboard { get; set; } = string.Empty;

        /// <summary>
        /// saveChanges goes to each Close, which ignores it, so nothing is saved.
        /// </summary>
        public void Quit(object saveChanges)
        {
            foreach (Document doc in new List<Document>(Documents))
                doc.Close(saveChanges);
        }

        public void Dispose() { }
    }

    public class Documents : IEnumerable<Document>
    {
        private readonly Application _app;
        private readonly List<Document> _list = new();
        private int _newCount;

        internal Documents(Application app) => _app = app;

        public int Count => _list.Count;

        public Document Add()
        {
            Document doc = new(_app, "Document" + ++_newCount);
            _list.Add(doc);
            _app.Selection.Collapse(doc, 0);
            return doc;
        }

        public Document Open(object fileName)
        {
            string path = System.Convert.ToString(fileName);
            if (!File.Exists(path))
                throw new COMException("File not found: " + path);
            Document doc = new(_app, path);
            WordTemplate.Load(doc, path);
            _list.Add(doc);
            _app.Selection.Collapse(doc, 0);
            return doc;
        }

        internal void Remove(Document doc) => _list.Remove(doc);

        public IEnumerator<Document> GetEnumerator() => _list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => _list.GetEnumerator();
    }

    /// <summary>La sélection : une plage du document, ou une ligne ou une colonne entière d'un tableau.</summary>
    public class Selection
    {
        private Document _doc;
        private int _start, _end;
        private Table _table;
        private int _row, _column;

        /// <summary>
        /// Style and ParagraphFormat only store what is set; the selected text is not changed by
        /// them.
        /// </summary>
        public object Style { get; set; }
        public ParagraphFormat ParagraphFormat { get; } = new();

        internal void Collapse(Document doc, int pos) => Set(doc, pos, pos, null, 0, 0);

        internal void Set(Document doc, int start, int end, Table table, int row, int column)
        {
            _doc = doc; _start = start; _end = end; _table = table; _row = row; _column = column;
        }

        private Document Doc => _doc ?? throw new COMException("No document selected");

        public string Text
        {
            get => Doc.Body.ToString(_start, _end - _start);
            set { Doc.Edit(_start, _end, value ?? string.Empty, false); _end = _start + (value ?? string.Empty).Length; }
        }

        public void TypeText(string text)
        {
            Doc.Edit(_start, _end, text, false);
            Collapse(_doc, _start + text.Length);
        }

        public void TypeParagraph() => TypeText("\r");

        public void Delete()
        {
            if (_table != null && _row > 0)
                foreach (Cell cell in _table.Rows[_row].Cells) cell.Clear();
            else if (_table != null && _column > 0)
                foreach (Row row in _table.Rows) row.Cells[_column].Clear();
            else
                Text = string.Empty;
        }

        public void InsertRowsBelow(object numRows)
        {
            if (_table == null || _row == 0)
                throw new COMException("No table row selected");
            _table.InsertRows(_row, System.Convert.ToInt32(numRows));
        }

        /// <summary>
        /// Copies to an in-memory string on the Application, not to the system clipboard as Word
        /// does; Paste reads that string back, text only.
        /// </summary>
        public void Copy() => Doc.Application.Clipboard = Text;

        public void Paste() => Text = Doc.Application.Clipboard;
    }

    public class ParagraphFormat
    {
        public Enums.WdParagraphAlignment Alignment { get; set; }
        public float SpaceBefore { get; set; }
        public float SpaceAfter { get; set; }
    }
}
