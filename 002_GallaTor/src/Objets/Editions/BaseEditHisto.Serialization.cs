/*
 * Writes and reads the edit-history fields through the fast serializer, after the base class's own
 * data. Reading must follow the same order and the same encodings as writing, so a field added to
 * one method needs a matching step at the same position in the other.
 */
using System;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Classe abstraite de base des objets information d'historique d'édition
    /// </summary>
    public abstract partial class BaseEditHisto
    {
        #region IFastSerializable Members
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null) { throw new ArgumentNullException(nameof(writer)); }
            // Base data comes first in the stream, so both methods call the base before handling
            // their own fields.
            base.InternalSerializeOwnedData(writer, context);
            writer.WriteOptimized(_codeExterne);
            writer.WriteOptimized(_codeModele);
            // The edit mode is stored as its int value and cast back to the enum when read.
            writer.WriteOptimized((int)_modeEdition);
            writer.WriteObject(_externalLink);
            writer.Write(_loadedSuivis);
            writer.WriteObject(_suivis);
            writer.Write(_loadingSuivisEnCours);
        }
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null) { throw new ArgumentNullException(nameof(reader)); }
            base.InternalDeserializeOwnedData(reader, context);
            _codeExterne = reader.ReadOptimizedString();
            _codeModele = reader.ReadOptimizedInt32();
            _modeEdition = (ModeEdition)reader.ReadOptimizedInt32();
            _externalLink = (BaseEditLinkedObject)reader.ReadObject();
            _loadedSuivis = reader.ReadBoolean();
            _suivis = (IUpdatableDataEntityCollection)reader.ReadObject();
            _loadingSuivisEnCours = reader.ReadBoolean();
        }
        #endregion
    }
}
