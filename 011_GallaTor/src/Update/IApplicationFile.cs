/*
 * Read-only description of an application file: relative path, name, extension, modification time,
 * size, hash and numeric id.
 */
using System;

namespace GallaTor.Update
{
    public interface IApplicationFile
    {
        string CheminRelatif { get; }

        string NomFichier { get; }

        string Extension { get; }

        DateTime DateModif { get; }

        long Taille { get; }

        string Hash { get; }

        int FileId { get; }
    }
}
