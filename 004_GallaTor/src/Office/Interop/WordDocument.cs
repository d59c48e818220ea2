/*
 * Wraps one open Word document, reached through NetOffice, behind methods that edit form fields,
 * bookmarks, shapes, tables, paragraphs and page margins, and that save, export, print and close
 * it. The field, bookmark, shape, table and print operations first confirm that the document has
 * not been closed. They then call Word and turn a COMException into a ComInteropException that
 * carries a method-specific message and keeps the original as its inner exception. Table
 * operations find the first table inside a named bookmark through SelectTableau, then act on
 * indexes that Word counts from 1, several of them by moving the application's shared Selection.
 * Close releases the document reference and raises DocumentClosed, so later checked calls fail
 * with an access error, and Dispose performs Close once.
 */
using System;
using System.Runtime.InteropServices;
using NetOffice.WordApi;
using NetOffice.WordApi.Enums;
using NetOffice.OfficeApi.Enums;
using NetOffice.OfficeApi;
using System.Drawing;
using GallaTor.Extensions;
using GallaTor.Office.Interop;

namespace GallaTor.Office.Interop
{
	public sealed class WordDocument : IWordDocument, IDisposable
	{
		/// <summary>
		/// The Word document being driven; the constructor sets it to a non-null value and only
		/// Close clears it, so null means the document has been closed.
		/// </summary>
		private Document _wordDocument;
		/// <summary>
		/// Set by Dispose so that a second Dispose does not call Close again.
		/// </summary>
		private bool _disposedValue;

		#region DocumentClosed
		/// <summary>
		/// Raised by Close after Word has closed the document, carrying the document's full name as
		/// it was read just before closing.
		/// </summary>
		public event EventHandler<DocumentEventArgs> DocumentClosed;

		private void OnDocumentClosed(DocumentEventArgs e)
		{
			if (DocumentClosed != null)
				DocumentClosed(this, e);
		}
		#endregion
		internal WordDocument(Document wordDocument, WordApplication wordApplication)
		{
			if (wordDocument == null)
			{
				throw new ArgumentNullException("wordDocument");
			}
			_wordDocument = wordDocument;

			if (wordApplication == null)
			{
				throw new ArgumentNullException("wordApplication");
			}
			this.WordApplication = wordApplication;
		}
		#region Private Methods
		/// <summary>
		/// Returns false only once Close has cleared the document; the public operations turn that
		/// into an access-failed ComInteropException.
		/// </summary>
		private bool CheckDocument()
		{
			//objet doit être instancié
			if (_wordDocument == null)
				return false;

			return true;
		}

		/// <summary>
		/// WordApplication is set by the constructor and has a private setter, so this returns
		/// false only if the class itself clears it.
		/// </summary>
		private bool CheckApplication()
		{
			//objet doit être instancié
			if (this.WordApplication == null)
				return false;

			return true;
		}
		#endregion

		#region WORD

		public void Select()
		{
			try
			{
				_wordDocument.Select();
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_Select_ComInteropException, e);
			}
		}
		/// <summary>
		/// Sauvegarder le document sous le nom spécifié.
		/// </summary>
		/// <param name="fileName">Nom et chemin complet du document.</param>
		public void SaveAs(string fileName)
		{
			try
			{
				_wordDocument.SaveAs(fileName);
			}
			catch (COMException e)
			{
				// The file name is formatted into the message so that the failing path appears in
				// the error.
				throw new ComInteropException(CB_Office_Interop.WordDocument_SaveAs_ComInteropException.ToFormatInvariant(fileName), e);
			}
		}
		/// <summary>
		/// Sauvegarder le document sous le nom spécifié au format Pdf.
		/// </summary>
		/// <param name="fileName">Nom et chemin complet du document.</param>
		public void ExportAsPdf(string fileName)
		{
			try
			{
				// Exports to PDF without opening the result afterwards, using Word's print
				// optimisation rather than its screen optimisation.
				_wordDocument.ExportAsFixedFormat(fileName, WdExportFormat.wdExportFormatPDF, false, WdExportOptimizeFor.wdExportOptimizeForPrint);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_ExportAsPdf_ComInteropException.ToFormatInvariant(fileName), e);
			}
		}
		/// <summary>
		/// Fermer le document.
		/// </summary>
		public void Close()
		{
			try
			{
				if (_wordDocument != null)
				{
					// The full name is read before closing because the event needs it and the
					// document reference is dropped right after.
					string documentName = _wordDocument.FullName;
					// False tells Word not to save, so unsaved changes are discarded; a caller who
					// needs them must call SaveAs first.
					_wordDocument.Close(false);
					this.OnDocumentClosed(new DocumentEventArgs(documentName));

					// Clearing the reference makes a repeated Close do nothing and makes the
					// checked operations report the access failure.
					_wordDocument = null;
				}
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_Close_ComInteropException, e);
			}
		}

		/// <summary>
		/// Ecrire un paragraphe à la fin du document.
		/// </summary>
		/// <param name="texte">Le texte du paragraphe à écrire.</param>
		/// <param name="nomStyle">Le nom du style à utiliser.</param>
		/// <param name="font">La police du paragraphe.</param>
		/// <param name="textAlign">Alignement du paragraphe.</param>
		/// <param name="spaceBefore">Espace avant le paragraphe en points.</param>
		/// <param name="spaceAfter">Espace après le paragraphe en points.</param>
		public void WriteParagraph(string texte, string nomStyle, System.Drawing.Font font, TextAlign textAlign, float spaceBefore, float spaceAfter)
		{
			if (font == null)
			{
				throw new ArgumentNullException("font");
			}

			try
			{
				//Toutes les opérations se passent sur l'objet Selection de la classe Application
				//--> Initialiser l'instance depuis l'objet Application du Document
				Selection selection = _wordDocument.Application.Selection;
				// The text goes in at the current selection of the Word application that owns this
				// document, so the paragraph lands wherever that selection sits when the call is
				// made.
				selection.TypeText(texte);

				//Appliquer le style
				selection.Style = GetStyle(nomStyle, font);

				// Alignment and spacing are set on the selection's paragraph format before
				// TypeParagraph, so they apply to the paragraph just typed; TypeParagraph then
				// starts a new paragraph for the next call.
				NetOffice.WordApi.ParagraphFormat p = selection.ParagraphFormat;
				switch (textAlign)
				{
					case TextAlign.Left:
						p.Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphLeft;
						break;
					case TextAlign.Center:
						p.Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphCenter;
						break;
					case TextAlign.Right:
						p.Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphRight;
						break;
					case TextAlign.Justify:
						p.Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphJustify;
						break;
					// Any TextAlign value not listed above, including a value outside the enum,
					// falls back to left alignment.
					default:
						p.Alignment = NetOffice.WordApi.Enums.WdParagraphAlignment.wdAlignParagraphLeft;
						break;
				}

				// The values are in points; for example, 6 and 12 give 6 pt above the paragraph
				// and 12 pt below it.
				p.SpaceBefore = spaceBefore;
				p.SpaceAfter = spaceAfter;
				selection.TypeParagraph();
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WriteParagraph_ComInteropException, e);
			}
		}

		/// <summary>
		/// Returns the document style named nomStyle, adding it when the lookup throws, and in both
		/// cases overwrites its font name, size, bold, italic and underline from the given font.
		/// Because an existing style is changed in place, every paragraph in the document that
		/// already uses that style takes the new font as well.
		/// </summary>
		private Style GetStyle(string nomStyle, System.Drawing.Font font)
		{
			Style s;
			//Essayer de trouver le style spécifié
			try
			{
				// When the name is absent, this indexer throws, and the catch-all below treats any
				// failure as a missing style and adds one under that name.
				s = _wordDocument.Styles[nomStyle];
			}
			catch
			{
				//Le style n'a pas été trouvé --> ajouter celui-ci
				s = _wordDocument.Styles.Add(nomStyle);
			}

			NetOffice.WordApi.Font police = s.Font;
			police.Name = font.Name;
			police.Size = font.Size;
			// Word takes numeric flags here, 1 for on and 0 for off; underline maps only to single
			// underline or none.
			police.Bold = font.Bold ? 1 : 0;
			police.Italic = font.Italic ? 1 : 0;
			police.Underline = font.Underline ? NetOffice.WordApi.Enums.WdUnderline.wdUnderlineSingle : NetOffice.WordApi.Enums.WdUnderline.wdUnderlineNone;

			return s;
		}

		/// <summary>
		/// Définir la valeur d'un champ de formulaire dans le document Word.
		/// </summary>
		/// <param name="fieldName">Le nom du champ (ie: l'identifiant du signet associé).</param>
		/// <param name="value">La valeur à donner au champ.</param>
		public void FormFieldSetValue(string fieldName, string value)
		{
			// An empty name is rejected with ArgumentNullException, the same as a null one.
			if (string.IsNullOrEmpty(fieldName))
			{
				throw new ArgumentNullException("fieldName");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				// An unknown field name makes the FormFields lookup fail in Word, which surfaces
				// as the wrapped exception naming the field.
				_wordDocument.FormFields[fieldName].Result = value;
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_FormFieldSetValue_ComInteropException.ToFormatInvariant(fieldName), e);
			}
		}

		/// <summary>
		/// Récupérer la valeur d'un champ de formulaire dans le document Word.
		/// </summary>
		/// <param name="fieldName">Le nom du champ (ie: l'identifiant du signet associé).</param>
		public string FormFieldGetValue(string fieldName)
		{
			if (string.IsNullOrEmpty(fieldName))
			{
				throw new ArgumentNullException("fieldName");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				return _wordDocument.FormFields[fieldName].Result;
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_FormFieldGetValue_ComInteropException.ToFormatInvariant(fieldName), e);
			}
		}

		/// <summary>
		/// Changer le texte d'un signet dans le document Word.
		/// </summary>
		/// <param name="bookmarkId">L'identifiant du signet.</param>
		/// <param name="texte">Le texte à insérer.</param>
		public void BookmarkSetTexte(string bookmarkId, string texte)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}

			// An empty replacement text is refused, so this method cannot be used to clear a
			// bookmark.
			if (string.IsNullOrEmpty(texte))
			{
				throw new ArgumentNullException("texte");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			// The story type and start position are read before the text is replaced, because the
			// bookmark is rebuilt from them afterwards.
			try
			{
				//Obtenir le signet
				Bookmark bookmark = _wordDocument.Bookmarks[bookmarkId];
				//Déterminer la zone dans laquelle se trouve le signet
				WdStoryType storyType = bookmark.StoryType;
				//Déterminer le début du signet
				int iStart = bookmark.Start;

				//Modifier la plage d'emplacements du signet
				bookmark.Range.Text = texte;

				//Obtenir la plage spécifique du signet
				NetOffice.WordApi.Range rng = _wordDocument.StoryRanges[storyType];
				// Re-adding the bookmark over the new text keeps it covering exactly what was
				// written, so BookmarkGetTexte can read it back. For example, a bookmark starting
				// at 120 given "Dupont" is rebuilt over 120 to 126. Taking the range from the
				// bookmark's own story keeps these positions valid when the bookmark lies in a
				// header, footer or other story.
				rng.SetRange(iStart, iStart + texte.Length);

				//Définir un nouveau signet dans la plage spécifique
				//  (ajoute le nouveau signet au document, et écrase l'ancien,
				//  étant entendu que les deux portent le même nom)
				_wordDocument.Bookmarks.Add(bookmarkId, rng);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_BookmarkSetTexte_ComInteropException.ToFormatInvariant(bookmarkId), e);
			}
		}

		/// <summary>
		/// Récupérer le texte contenu dans un signet dans le document Word.
		/// </summary>
		/// <param name="bookmarkId">L'identifiant du signet .</param>
		public string BookmarkGetTexte(string bookmarkId)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				return _wordDocument.Bookmarks[bookmarkId].Range.Text;
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_BookmarkGetTexte_ComInteropException.ToFormatInvariant(bookmarkId), e);
			}
		}

		/// <summary>
		/// Changer la visibilité des objets Shape (chart, ...) dans la section ShapeRange d'un signet dans le document Word.
		/// </summary>
		/// <param name="bookmarkId">L'index du signet de l'objet Shape .</param>
		/// <param name="visibility">True pour afficher l'objet Shape.</param>
		public void ShapeSetVisible(string bookmarkId, bool visibility)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				NetOffice.WordApi.ShapeRange shapeRange = _wordDocument.Bookmarks[bookmarkId].Range.ShapeRange;
				// This ComInteropException is not a COMException, so the catch below does not
				// intercept it and it reaches the caller without a second wrapping.
				if (shapeRange == null)
				{
					throw new ComInteropException(CB_Office_Interop.WordDocument_ShapeSetVisible_ComInteropException_Localization.ToFormatInvariant(bookmarkId));
				}

				// Visibility is applied to every shape in the bookmark's range at once.
				shapeRange.Visible = (visibility ? MsoTriState.msoTrue : MsoTriState.msoFalse);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_ShapeSetVisible_ComInteropException.ToFormatInvariant(bookmarkId), e);
			}
		}

		/// <summary>
		/// Changer la visibilité d'un objet Shape (chart, ...) dans le document Word.
		/// </summary>
		/// <param name="shapeIndex">L'index de l'objet Shape .</param>
		/// <param name="visibility">True pour afficher l'objet Shape.</param>
		public void ShapeSetVisible(int shapeIndex, bool visibility)
		{
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				// shapeIndex follows Word's Shapes collection, which counts from 1; an
				// out-of-range index fails in Word and is rewrapped with the index in the message.
				_wordDocument.Shapes[shapeIndex].Visible = (visibility ? MsoTriState.msoTrue : MsoTriState.msoFalse);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_ShapeSetVisible_ComInteropException_Shape.ToFormatInvariant(shapeIndex), e);
			}
		}

		public void ShapeScaleHeight(int shapeIndex, float scale)
		{
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				// Scales relative to the shape's current height, not its original size, and keeps
				// the top-left corner fixed; for example, scale 0.5 applied twice leaves a quarter
				// of the starting height.
				_wordDocument.Shapes[shapeIndex].ScaleHeight(scale, MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_ShapeScaleHeight_ComInteropException.ToFormatInvariant(shapeIndex), e);
			}
		}

		public void PrintOut(string printerName)
		{
			this.PrintOut(printerName, false);
		}

		/// <summary>
		/// Word's active printer is switched before printing because the document prints on
		/// whichever printer is active. bSuspendExec is passed as the first argument of Word's
		/// PrintOut, which is the background-printing flag, and the public overload passes false.
		/// </summary>
		internal void PrintOut(string printerName, bool bSuspendExec)
		{
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}
			if (!CheckApplication())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordAppAccessFailed);
			}

			try
			{
				this.WordApplication.ChangeActivePrinter(printerName);

				//Impression
				_wordDocument.PrintOut(bSuspendExec);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_PrintOut_ComInteropException, e);
			}
			catch
			{
				throw;
			}
		}

		/// <summary>
		/// Returns the first table (Word collections count from 1) inside the named bookmark's
		/// range; a missing bookmark or a range without a table fails inside Word. The catch-all
		/// rethrows unchanged, so callers receive either a COMException or a ComInteropException
		/// and wrap both the same way.
		/// </summary>
		private Table SelectTableau(string bookmarkId)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}

			Table table;
			try
			{
				if (!CheckDocument())
				{
					throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
				}

				//Le signet désigne le bookmark
				//Utiliser le premier tableau trouvé
				table = _wordDocument.Bookmarks[bookmarkId].Range.Tables[1];
				if (table == null)
				{
					throw new ComInteropException(CB_Office_Interop.WordDocument_SelectTableau_ComInteropException.ToFormatInvariant(bookmarkId));
				}
			}
			catch
			{
				throw;
			}

			return table;
		}

		/// <summary>
		/// Returns the table's row count; every failure, whether from Word or from SelectTableau,
		/// is reported as one ComInteropException whose inner exception keeps the cause.
		/// </summary>
		public int TableauNombreLignes(string bookmarkId)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			int nb;
			try
			{
				Table t = SelectTableau(bookmarkId);
				nb = t.Rows.Count;
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauNombreLignes_ComInteropException, e);
			}
			catch (ComInteropException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauNombreLignes_ComInteropException, e);
			}

			return nb;
		}



		/// <summary>
		/// Selects row ligneIndex and inserts nbLignes rows beneath it through the application
		/// Selection, so the selection changes as a side effect. For example, ligneIndex 3 and
		/// nbLignes 2 add new rows 4 and 5 and push the old row 4 to row 6.
		/// </summary>
		public void TableauAjouterLignesDessous(string bookmarkId, int ligneIndex, int nbLignes)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				Table t = SelectTableau(bookmarkId);

				//Sélectionner la ligne du tableau après laquelle sera insérée la ligne
				t.Rows[ligneIndex].Select();
				_wordDocument.Application.Selection.InsertRowsBelow(nbLignes);
			}
			catch (COMException e)
			{
				// The message arguments are the row count first, then the row index.
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauAjouterLignesDessous_ComInteropException.ToFormatInvariant(nbLignes, ligneIndex), e);
			}
			catch (ComInteropException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauAjouterLignesDessous_ComInteropException.ToFormatInvariant(nbLignes, ligneIndex), e);
			}
		}

		public void TableauSupprimeLigne(string bookmarkId, int ligneIndex)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}

			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				Table table = SelectTableau(bookmarkId);
				// Deletes the row object itself, so the following rows shift up by one;
				// TableauEffaceContenuLigne instead works through the Selection.
				table.Rows[ligneIndex].Delete();
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauSupprimeLigne_ComInteropException.ToFormatInvariant(ligneIndex), e);
			}
			catch (ComInteropException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauSupprimeLigne_ComInteropException.ToFormatInvariant(ligneIndex), e);
			}
		}

		public void TableauEffaceContenuLigne(string bookmarkId, int ligneIndex)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				Table t = SelectTableau(bookmarkId);
				// The row is selected and then the application Selection is deleted, rather than
				// calling Delete on the row object.
				t.Rows[ligneIndex].Select();
				_wordDocument.Application.Selection.Delete();
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauEffaceContenuLigne_ComInteropException.ToFormatInvariant(ligneIndex), e);
			}
			catch (ComInteropException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauEffaceContenuLigne_ComInteropException.ToFormatInvariant(ligneIndex), e);
			}
		}

		public void TableauEffaceContenuColonne(string bookmarkId, int colonneIndex)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				Table t = SelectTableau(bookmarkId);
				// Same approach as for a row, with a column index that Word counts from 1.
				t.Columns[colonneIndex].Select();
				_wordDocument.Application.Selection.Delete();
			}
			catch (ComInteropException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauEffaceContenuColonne_ComInteropException.ToFormatInvariant(colonneIndex), e);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauEffaceContenuColonne_ComInteropException.ToFormatInvariant(colonneIndex), e);
			}
		}

		public void TableauSetValeurCellule(string bookmarkId, int ligneIndex, int colonneIndex, string valeur)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				Table t = SelectTableau(bookmarkId);
				// The row index comes first, then the cell within that row, both from 1; valeur
				// replaces the text of the selected cell.
				t.Rows[ligneIndex].Cells[colonneIndex].Select();
				_wordDocument.Application.Selection.Text = valeur;
			}
			catch (ComInteropException e)
			{
				// The message arguments are column, row and value, in that order.
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauSetValeurCellule_ComInteropException.ToFormatInvariant(colonneIndex, ligneIndex, valeur), e);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauSetValeurCellule_ComInteropException.ToFormatInvariant(colonneIndex, ligneIndex, valeur), e);
			}
		}

		public void TableauCopieCellule(string bookmarkId, int ligneIndexSource, int colonneIndexSource, int ligneIndexDestination, int colonneIndexDestination)
		{
			if (string.IsNullOrEmpty(bookmarkId))
			{
				throw new ArgumentNullException("bookmarkId");
			}
			if (!CheckDocument())
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_WordDocAccessFailed);
			}

			try
			{
				// Copy and Paste go through the system clipboard, so its previous content is
				// replaced; the source cell must be selected and copied before the destination is
				// selected.
				Table t = SelectTableau(bookmarkId);
				t.Rows[ligneIndexSource].Cells[colonneIndexSource].Select();
				_wordDocument.Application.Selection.Copy();

				t.Rows[ligneIndexDestination].Cells[colonneIndexDestination].Select();
				_wordDocument.Application.Selection.Paste();
			}
			catch (ComInteropException e)
			{
				// The message arguments are source row, source column, destination row and
				// destination column.
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauCopieCellule_ComInteropException.ToFormatInvariant(ligneIndexSource, colonneIndexSource, ligneIndexDestination, colonneIndexDestination), e);
			}
			catch (COMException e)
			{
				throw new ComInteropException(CB_Office_Interop.WordDocument_TableauCopieCellule_ComInteropException.ToFormatInvariant(ligneIndexSource, colonneIndexSource, ligneIndexDestination, colonneIndexDestination), e);
			}
		}

		#endregion

		#region FIELDS
		/// <summary>
		/// Set only by the constructor; PrintOut uses it to change the active printer.
		/// </summary>
		public WordApplication WordApplication { get; private set; }

		#region MARGES + POSITION EN-TETE ET PIED
		/// <summary>
		/// Distance entre le haut de la page et le haut de l'en-tête.
		/// </summary>
		public float HeaderDistance
		{
			// Like the other margin properties below, this reads Word's PageSetup in points; after
			// Close the getter returns 0 and the setter does nothing.
			get
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					return _wordDocument.PageSetup.HeaderDistance;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					_wordDocument.PageSetup.HeaderDistance = value;
				}
			}
		}
		/// <summary>
		/// Distance entre le bas de la page et le bas du pied de page.
		/// </summary>
		public float FooterDistance
		{
			get
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					return _wordDocument.PageSetup.FooterDistance;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					_wordDocument.PageSetup.FooterDistance = value;
				}
			}
		}
		public float LeftMargin
		{
			get
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					return _wordDocument.PageSetup.LeftMargin;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					_wordDocument.PageSetup.LeftMargin = value;
				}
			}
		}
		public float RightMargin
		{
			get
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					return _wordDocument.PageSetup.RightMargin;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					_wordDocument.PageSetup.RightMargin = value;
				}
			}
		}
		public float TopMargin
		{
			get
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					return _wordDocument.PageSetup.TopMargin;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					_wordDocument.PageSetup.TopMargin = value;
				}
			}
		}
		public float BottomMargin
		{
			get
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					return _wordDocument.PageSetup.BottomMargin;
				}
				else
				{
					return 0;
				}
			}
			set
			{
				if (_wordDocument != null && _wordDocument.PageSetup != null)
				{
					_wordDocument.PageSetup.BottomMargin = value;
				}
			}
		}
		#endregion
		#endregion

		#region FINALIZE / DISPOSE
		/// <summary>
		/// Closes the document without saving on the first call only; later calls only keep the
		/// flag set.
		/// </summary>
		private void Dispose(bool disposing)
		{
			if (!_disposedValue)
			{
				Close();
			}
			_disposedValue = true;
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		#endregion
	}
}
