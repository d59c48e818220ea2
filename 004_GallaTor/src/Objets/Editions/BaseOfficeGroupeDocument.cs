using GallaTor.Objets.Core;
using GallaTor.Office.Interop;
using GallaTor.Objets.Editions;

namespace GallaTor.Objets.Editions
{
	public abstract class BaseOfficeGroupeDocument<TEntity> : BaseGroupeDocument<TEntity> where TEntity : BaseEntity
	{
		protected BaseOfficeGroupeDocument(SuiviBehaviour comportementSuivi)
			: base(comportementSuivi)
		{
		}

		/// <summary>
		/// Saves every Word document of the group, then stops at the first one whose state is
		/// neither Printed nor PrintBypassed and returns -1; documents after it are neither saved
		/// nor counted.
		/// </summary>
		internal int SaveAsWordFile(System.IO.FileInfo file)
		{
			int nbDocumentsModifies = 0;
			foreach (BaseDocument<TEntity> document in this.Documents.Values)
			{
				if (document is IWordEditionDocument)
				{
					(document as IWordEditionDocument).SaveAsWordFile(file);
				}

				// State is read after saving, so it reflects the state left by SaveAsWordFile.
				if ((document.State != DocumentState.Printed) && (document.State != DocumentState.PrintBypassed))
				{
					return -1;
				}
				if (document.State == DocumentState.Printed)
				{
					nbDocumentsModifies++;
				}
			}
			// Counts only documents in state Printed; an empty group returns 0.
			return nbDocumentsModifies;
		}

		internal bool WriteDataEditInitiale(TEntity dataEntity)
		{
			return base.InternalWriteDataEditInitiale(dataEntity);
		}

		internal bool ResetWrittenData(TEntity dataEntity)
		{
			return base.InternalResetWrittenData(dataEntity);
		}

		internal bool HistoriserEditionInitiale(TEntity entity, ModeEdition modeEdition, bool suiviReponse)
		{
			return base.InternalHistoriserEditionInitiale(entity, modeEdition, suiviReponse);
		}
	}
}
