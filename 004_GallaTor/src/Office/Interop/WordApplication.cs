/*
 * Keeps one shared Word automation session. NewInstance hands out the shared instance, and
 * OpenApplication starts Word or reuses the running one. NewDocument and OpenDocument return
 * WordDocument wrappers kept in a dictionary that drops an entry when its document closes.
 * Document calls need OpenApplication first, because until then the Word reference is null and
 * they throw ComInteropException. Quit restores the printer active when the session opened,
 * disposes the tracked documents, quits Word without saving and releases it. Dispose runs Quit
 * once and marks the instance so that NewInstance replaces it.
 */
using GallaTor.Extensions;
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.IO;

namespace GallaTor.Office.Interop
{
    public sealed class WordApplication : IDisposable
    {
        #region Inner structures

        private class DocumentsDictionary : Dictionary<string, WordDocument>, IDisposable
        {
            private bool _disposedValue;

            /// <summary>
            /// Hides rather than overrides Dictionary.Add, so only calls through a
            /// DocumentsDictionary reference subscribe to DocumentClosed. The subscription comes
            /// before base.Add, which throws ArgumentException on a duplicate key.
            /// </summary>
            public new void Add(string key, WordDocument value)
            {
                value.DocumentClosed += HandleDocumentClosed;

                base.Add(key, value);
            }

            private void HandleDocumentClosed(object sender, DocumentEventArgs e)
            {
                // The entry is found by its document, since a document saved under another name
                // no longer bears the key it was added under.
                foreach (KeyValuePair<string, WordDocument> entry in this)
                    if (entry.Value == sender) { Remove(entry.Key); break; }
            }

            protected virtual void Dispose(bool disposing)
            {
                if (!_disposedValue)
                {
                    if (disposing)
                    {
                        // Disposing a document raises DocumentClosed, which removes its entry: the
                        // loop walks a copy of Values.
                        foreach (WordDocument wordDoc in new List<WordDocument>(base.Values))
                        {
                            wordDoc?.Dispose();
                        }
                    }
                }

                _disposedValue = true;
            }

            public void Dispose()
            {
                Dispose(true);

                GC.SuppressFinalize(this);
            }
        }

        #endregion

        #region Fields and Properties

        /// <summary>
        /// Guards NewInstance only; instance members take no lock.
        /// </summary>
        private static readonly object _mylock = new object();
        private NetOffice.WordApi.Application _wordApp = null;
        /// <summary>
        /// Keys are Word's name for new documents and the path as passed for opened ones.
        /// </summary>
        private DocumentsDictionary _openDocuments = null;
        /// <summary>
        /// Printer active when OpenApplication ran; Quit sets it back.
        /// </summary>
        private string _initialPrinter = null;

        public bool IsRunning { get { return CheckApplication(); } }

        public string ActivePrinter
        {
            // Empty string when Word is not running.
            get { return _wordApp == null ? string.Empty : _wordApp.ActivePrinter; }
        }

        public int ActiveDocumentsCount { get { return _openDocuments == null ? 0 : _openDocuments.Count; } }

        #endregion

        #region Construction

        private static WordApplication _instance = null;

        private WordApplication() { }

        #endregion

        #region Methodes

        private bool CheckApplication()
        {
            if (_wordApp == null)
                return false;

            return true;
        }

        public void OpenApplication(bool visibility)
        {
            try
            {
                if (_wordApp == null)
                    _wordApp = new NetOffice.WordApi.Application();

                _wordApp.Visible = visibility;
                _initialPrinter = _wordApp.ActivePrinter;
                // A second call keeps the running Word but re-reads the printer and puts a new,
                // empty dictionary in place of the earlier one.
                _openDocuments = new DocumentsDictionary();
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.WordApplication_OpenApplication_ComInteropException, comExc);
            }
        }

        public void Quit()
        {
            try // Fermeture et libération des ressources
            {
                if (_wordApp != null)
                {
                    // The printer is set back first. If any step throws, the later steps are
                    // skipped and _wordApp stays set, so IsRunning remains true.
                    _wordApp.ActivePrinter = _initialPrinter;
                    // Documents are closed before the application quits.
                    _openDocuments?.Dispose();
                    _openDocuments = null;
                    // Passing false quits without saving.
                    _wordApp.Quit(false);

                    _wordApp.Dispose();
                    _wordApp = null;
                }
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.WordApplication_Quit_ComInteropException, comExc);
            }
        }

        public void ChangeActivePrinter(string sPrinterName)
        {
            if (!CheckApplication()) throw new ComInteropException(CB_Office_Interop.WordApplication_ChangeActivePrinter_ComInteropException);

            // Null and empty names count as equal, and nothing is changed when the printer already
            // matches.
            if ((_wordApp.ActivePrinter ?? "") != (sPrinterName ?? ""))
            {
                try
                {
                    _wordApp.ActivePrinter = sPrinterName;
                }
                catch
                {
                    // Any exception, not only COMException, ends here and is replaced by a
                    // ComInteropException that does not carry the original as inner exception.
                    throw new ComInteropException(CB_Office_Interop.WordApplication_ChangeActivePrinter_ErrorOccured.ToFormatInvariant(sPrinterName));
                }
            }
        }

        public WordDocument NewDocument()
        {
            if (!CheckApplication()) throw new ComInteropException(CB_Office_Interop.WordApplication_ComInteropException_CheckApplication);

            NetOffice.WordApi.Document doc = null;

            try
            {
                doc = _wordApp.Documents.Add();
                if (doc != null)
                    _openDocuments.Add(doc.Name, new WordDocument(doc, this));
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.WordApplication_NewDocument_ComInteropException, comExc);
            }

            // Returns the wrapper just stored, found again under doc.Name.
            return doc == null ? null : _openDocuments[doc.Name];
        }

        public WordDocument OpenDocument(FileInfo file)
        {
            if (file == null) throw new ArgumentNullException("file");

            return OpenDocument(file.FullName);
        }

        public WordDocument OpenDocument(string fileName)
        {
            if (string.IsNullOrEmpty(fileName)) throw new ArgumentNullException("fileName");

            if (!CheckApplication()) throw new ComInteropException(CB_Office_Interop.WordApplication_ComInteropException_CheckApplication);

            // The lookup uses fileName exactly as given, so a different spelling of the same path,
            // such as a relative one, misses and Word is asked to open it again.
            if (_openDocuments.ContainsKey(fileName)) return _openDocuments[fileName];

            try
            {
                NetOffice.WordApi.Document openedDocument = _wordApp.Documents.Open(fileName);

                if (openedDocument == null) // Let's try to find it amongst the already opened documents, if any
                {
                    foreach (NetOffice.WordApi.Document doc in _wordApp.Documents)
                    {
                        // The fallback compares full paths as exact, case-sensitive strings.
                        if ((doc.FullName ?? "") == (fileName ?? ""))
                        {
                            openedDocument = doc;
                            break;
                        }
                    }
                }

                if (openedDocument != null)
                {
                    // Keyed by fileName as passed rather than the document's name, so the check
                    // above finds it on the next call with the same string.
                    _openDocuments.Add(fileName, new WordDocument(openedDocument, this));
                    return _openDocuments[fileName];
                }
                else
                    throw new ComInteropException(CB_Office_Interop.WordApplication_OpenDocument_Aborted.ToFormatInvariant(fileName));
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.WordApplication_OpenDocument_ComExceptionOccured.ToFormatInvariant(fileName), comExc);
            }
        }

        #endregion

        #region IDisposable Support

        private bool _disposedValue = false;

        private void Dispose(bool disposing)
        {
            // If Quit throws, the flag is not set, so NewInstance keeps returning this instance
            // and a later Dispose runs Quit again.
            if (!_disposedValue)
            {
                if (disposing)
                {
                    Quit();
                }
            }

            _disposedValue = true;
        }

        public void Dispose()
        {
            Dispose(true);

            GC.SuppressFinalize(this);
        }
        #endregion

        /// <summary>
        /// Creates a new instance when none exists or the last one was disposed. After Quit alone,
        /// the same instance comes back and OpenApplication can start Word again.
        /// </summary>
        public static WordApplication NewInstance()
        {
            lock (_mylock)
            {
                if (_instance == null || _instance._disposedValue)
                {
                    _instance = new WordApplication();
                }

                return _instance;
            }
        }
    }
}
