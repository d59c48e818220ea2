// Stand-in: reads a Word file (.docx/.dotx, read with DocumentFormat.OpenXml) into the in-memory document of the
// NetOffice Word stand-in: its text, bookmarks, text form fields (their result), tables and style names.
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace NetOffice.WordApi
{
    internal sealed class WordTemplate
    {
        private readonly Document _doc;
        private readonly Dictionary<string, Span> _openBookmarks = new();
        private string _fieldName;
        private Span _field;

        private WordTemplate(Document doc) => _doc = doc;

        internal static void Load(Document doc, string path)
        {
            using WordprocessingDocument package = WordprocessingDocument.Open(path, false);
            MainDocumentPart main = package.MainDocumentPart;
            foreach (W.Style style in main.StyleDefinitionsPart?.Styles?.Elements<W.Style>() ?? Enumerable.Empty<W.Style>())
                doc.Styles.Add(style.StyleName?.Val?.Value ?? style.StyleId?.Value);
            new WordTemplate(doc).Walk(main.Document.Body);
        }

        private int Pos => _doc.Body.Length;

        private void Walk(OpenXmlElement element)
        {
            switch (element)
            {
                case W.Table table:
                    Table t = new(_doc);
                    foreach (W.TableRow tr in table.Elements<W.TableRow>())
                    {
                        List<Span> row = new();
                        foreach (W.TableCell tc in tr.Elements<W.TableCell>())
                        {
                            Span cell = _doc.Track(null, null, Pos, Pos);
                            WalkChildren(tc);
                            if (_doc.Body.Length > cell.Start && _doc.Body[Pos - 1] == '\r')
                                _doc.Body.Length--;
                            cell.End = Pos;
                            // Word's Range.Text ends each cell and each row with a carriage return
                            // followed by a bell. Here the cell's trailing paragraph mark is
                            // removed and the cell ends with a lone bell, and a row ends with a
                            // carriage return after its last bell.
                            _doc.Body.Append('\a');
                            row.Add(cell);
                        }
                        _doc.Body.Append('\r');
                        t.Grid.Add(row);
                    }
                    if (t.Grid.Count > 0 && t.Grid[0].Count > 0)
                        _doc.TableList.Add(t);
                    break;
                case W.Paragraph:
                    WalkChildren(element);
                    _doc.Body.Append('\r');
                    break;
                case W.Text text:
                    _doc.Body.Append(text.Text);
                    break;
                case W.TabChar:
                    _doc.Body.Append('\t');
                    break;
                case W.BookmarkStart start:
                    _openBookmarks[start.Id] = _doc.Track(_doc.BookmarkSpans, start.Name, Pos, Pos);
                    break;
                case W.BookmarkEnd end:
                    if (_openBookmarks.TryGetValue(end.Id, out Span b))
                        b.End = Pos;
                    break;
                case W.FieldChar fc:
                    if (fc.FieldCharType.Value == W.FieldCharValues.Begin)
                        _fieldName = fc.FormFieldData?.GetFirstChild<W.FormFieldName>()?.Val;
                    else if (fc.FieldCharType.Value == W.FieldCharValues.Separate && _fieldName != null)
                        _field = _doc.Track(_doc.FieldSpans, _fieldName, Pos, Pos);
                    else if (fc.FieldCharType.Value == W.FieldCharValues.End && _field != null)
                    {
                        _field.End = Pos;
                        _field = null;
                        _fieldName = null;
                    }
                    break;
                case W.FieldCode:
                case W.DeletedText:
                case W.RunProperties:
                case W.ParagraphProperties:
                    break;
                // Line, page and column breaks fall here and add nothing, whereas Word's text
                // holds a character for each.
                default:
                    WalkChildren(element);
                    break;
            }
        }

        private void WalkChildren(OpenXmlElement element)
        {
            foreach (OpenXmlElement child in element.ChildElements)
                Walk(child);
        }
    }
}
