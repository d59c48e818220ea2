using System;

namespace GallaTor.Update
{
    public sealed class FileProcessEventArgs : EventArgs
    {
        public FileProcessEventArgs(FichierPublication file, bool isIndexed)
        {
            CurrentFile = file ?? throw new ArgumentNullException("file");
            IsIndexed = isIndexed;
        }

        /// <summary> Fichier en cours de traitement </summary>
        public FichierPublication CurrentFile { get; private set; }

        /// <summary> Le fichier a été pris en compte comme indexed? </summary>
        public bool IsIndexed { get; private set; }
    }
}
