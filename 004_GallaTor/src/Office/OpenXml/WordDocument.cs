using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace GallaTor.Office.OpenXml;

/// <summary>
/// Document Word (docx) ouvert en mémoire depuis un fichier modèle, sans application Word : le fichier modèle
/// n'est jamais modifié, le document rempli est écrit par <see cref="SaveAs"/>.
/// </summary>
public sealed class WordDocument : IWordDocument
{
    private readonly MemoryStream _stream;
    private WordprocessingDocument _document;

    /// <summary>Ouvre une copie en mémoire du fichier modèle (dotx ou docx)</summary>
    /// <param name="templateFile">Fichier modèle</param>
    /// <param name="useData">Conserver les textes déjà présents dans les signets et les champs du modèle ?
    /// Sinon ils sont vidés à l'ouverture.</param>
    /// <exception cref="ArgumentNullException"><paramref name="templateFile"/> est null</exception>
    public WordDocument(FileInfo templateFile, bool useData)
    {
        if (templateFile is null)
            throw new ArgumentNullException(nameof(templateFile));

        byte[] modele = File.ReadAllBytes(templateFile.FullName);
        _stream = new MemoryStream();
        _stream.Write(modele, 0, modele.Length);
        _document = WordprocessingDocument.Open(_stream, true);
        // Un modèle (dotx) devient un document (docx)
        if (_document.DocumentType != WordprocessingDocumentType.Document)
            _document.ChangeDocumentType(WordprocessingDocumentType.Document);

        if (!useData)
        {
            foreach (string bookmark in Body.Descendants<BookmarkStart>().Select(b => b.Name?.Value).ToList())
                SetText(BookmarkRuns(bookmark), string.Empty);
            foreach (string field in Body.Descendants<FormFieldName>().Select(f => f.Val?.Value).ToList())
                SetText(FieldRuns(field), string.Empty);
        }
    }

    private Body Body => _document.MainDocumentPart.Document.Body;

    /// <summary>Changer le texte d'un signet dans le document Word.</summary>
    /// <param name="bookmarkId">L'identifiant du signet.</param>
    /// <param name="texte">Le texte à insérer.</param>
    /// <exception cref="ArgumentException">Le signet n'existe pas</exception>
    public void BookmarkSetTexte(string bookmarkId, string texte)
    {
        if (string.IsNullOrEmpty(bookmarkId))
            throw new ArgumentNullException(nameof(bookmarkId));

        SetText(BookmarkRuns(bookmarkId), texte);
    }

    /// <summary>Définir la valeur d'un champ de formulaire dans le document Word.</summary>
    /// <param name="fieldName">Le nom du champ.</param>
    /// <param name="value">La valeur à donner au champ.</param>
    /// <exception cref="ArgumentException">Le champ n'existe pas</exception>
    public void FormFieldSetValue(string fieldName, string value)
    {
        if (string.IsNullOrEmpty(fieldName))
            throw new ArgumentNullException(nameof(fieldName));

        SetText(FieldRuns(fieldName), value);
    }

    /// <summary>Le point d'insertion et les portions de texte entre le début et la fin du signet.</summary>
    private (OpenXmlElement After, List<Run> Runs) BookmarkRuns(string bookmarkId)
    {
        BookmarkStart start = Body.Descendants<BookmarkStart>().FirstOrDefault(b => b.Name?.Value == bookmarkId)
            ?? throw new ArgumentException(bookmarkId, nameof(bookmarkId));
        List<OpenXmlElement> all = Body.Descendants().ToList();
        int first = all.IndexOf(start);
        int last = all.FindIndex(first, e => e is BookmarkEnd end && end.Id?.Value == start.Id?.Value);
        return (start, all.Skip(first).Take((last < 0 ? all.Count : last) - first).OfType<Run>().ToList());
    }

    /// <summary>Le point d'insertion et les portions du résultat du champ (entre les marques séparation et fin).</summary>
    private (OpenXmlElement After, List<Run> Runs) FieldRuns(string fieldName)
    {
        List<Run> runs = Body.Descendants<Run>().ToList();
        int begin = runs.FindIndex(r => r.GetFirstChild<FieldChar>()?.FormFieldData?.GetFirstChild<FormFieldName>()?.Val?.Value == fieldName);
        if (begin < 0)
            throw new ArgumentException(fieldName, nameof(fieldName));
        int separate = runs.FindIndex(begin, r => r.GetFirstChild<FieldChar>()?.FieldCharType?.Value == FieldCharValues.Separate);
        int end = runs.FindIndex(begin, r => r.GetFirstChild<FieldChar>()?.FieldCharType?.Value == FieldCharValues.End);
        return (runs[separate], runs.Skip(separate + 1).Take(end - separate - 1).ToList());
    }

    /// <summary>Remplace le texte des portions par une seule portion (mise en forme de la première).</summary>
    private static void SetText((OpenXmlElement After, List<Run> Runs) target, string texte)
    {
        Run run = new(new DocumentFormat.OpenXml.Wordprocessing.Text(texte ?? string.Empty) { Space = SpaceProcessingModeValues.Preserve });
        RunProperties format = target.Runs.Select(r => r.RunProperties).FirstOrDefault(p => p != null);
        if (format != null)
            run.PrependChild((RunProperties)format.CloneNode(true));
        target.Runs.ForEach(r => r.Remove());
        target.After.InsertAfterSelf(run);
    }

    /// <summary>Les lignes du texte du document (paragraphes ; cellules d'un tableau séparées par des tabulations)</summary>
    private IEnumerable<string> Lignes()
    {
        foreach (OpenXmlElement element in Body.ChildElements)
        {
            if (element is Paragraph p)
                yield return Texte(p);
            else if (element is Table t)
                foreach (TableRow row in t.Elements<TableRow>())
                    yield return string.Join("\t", row.Elements<TableCell>().Select(Texte));
        }
    }

    /// <summary>Le texte affiché d'un élément (sans les codes de champ)</summary>
    private static string Texte(OpenXmlElement element)
        => string.Concat(element.Descendants<DocumentFormat.OpenXml.Wordprocessing.Text>().Select(t => t.Text));

    /// <inheritdoc/>
    public void SaveAs(string fileName)
    {
        if (fileName is null)
            throw new ArgumentNullException(nameof(fileName));

        _document.Clone(fileName).Dispose();
    }

    /// <inheritdoc/>
    /// <remarks>Le texte du document, en Arial 11 sur des pages A4.</remarks>
    public void ExportAsPdf(string fileName)
    {
        if (fileName is null)
            throw new ArgumentNullException(nameof(fileName));

        using PdfDocument pdf = new();
        XFont font = new("Arial", 11);
        XGraphics gfx = null;
        double y = double.MaxValue;
        foreach (string ligne in Lignes())
        {
            if (y > XUnit.FromMillimeter(277).Point)
            {
                gfx?.Dispose();
                gfx = XGraphics.FromPdfPage(pdf.AddPage());
                y = XUnit.FromMillimeter(20).Point;
            }
            gfx.DrawString(ligne.Replace('\t', ' '), font, XBrushes.Black, XUnit.FromMillimeter(20).Point, y);
            y += font.GetHeight();
        }
        gfx?.Dispose();
        if (pdf.PageCount == 0)
            pdf.AddPage();
        pdf.Save(fileName);
    }

    /// <inheritdoc/>
    public void PrintOut(string printerName)
    {
        if (printerName is null)
            throw new ArgumentNullException(nameof(printerName));

        Queue<string> lignes = new(Lignes());
        using PrintDocument pd = new();
        // Un nom vide désigne l'imprimante par défaut
        if (printerName.Length > 0)
            pd.PrinterSettings.PrinterName = printerName;
        using System.Drawing.Font font = new("Arial", 11);
        pd.PrintPage += (s, e) =>
        {
            float y = e.MarginBounds.Top;
            while (lignes.Count > 0 && y + font.GetHeight(e.Graphics) <= e.MarginBounds.Bottom)
            {
                e.Graphics.DrawString(lignes.Dequeue(), font, Brushes.Black, e.MarginBounds.Left, y);
                y += font.GetHeight(e.Graphics);
            }
            e.HasMorePages = lignes.Count > 0;
        };
        pd.Print();
    }

    /// <summary>Libère le document en mémoire</summary>
    public void Dispose()
    {
        _document?.Dispose();
        _document = null;
        _stream.Dispose();
    }
}
