using System;
using System.IO;
using System.Text;

namespace GallaTor.Wrappers
{
    /// <summary>
    /// Abstraction over writing a text file so it can be replaced in tests. Initialize opens the
    /// file and must come before Write or Flush. Written data reaches the file only on Flush, and
    /// callers must dispose the writer.
    /// </summary>
    public interface IStreamWriter : IDisposable
    {
        /// <summary>
        /// Ouverture du fichier à écrire
        /// </summary>
        /// <param name="path">Chemin d'accès au fichier</param>
        /// <param name="append">Si vrai, le fichier existant doit être complété</param>
        /// <param name="encoding">Encodage du fichier</param>
        void Initialize(string path, bool append, Encoding encoding);

        /// <summary>
        /// Ecrit une valeur dans le stream
        /// </summary>
        /// <param name="value"></param>
        void Write(string value);

        /// <summary>
        /// Envoi les données du stream dans le fichier (physiquement écrit les octets)
        /// </summary>
        void Flush();

        /// <summary>
        /// Retourne la propriété BaseStream sous-jacente
        /// </summary>
        Stream BaseStream { get; }
    }
}
