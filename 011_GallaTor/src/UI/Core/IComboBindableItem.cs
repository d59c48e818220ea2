using System;

namespace GallaTor.UI.Core
{
    public interface IComboBindableItem
    {
        string ValueMemberName { get; }

        string DisplayMemberName { get; }

        Type ValueMemberType { get; }

        /// <summary>
        /// L'objet modeleé affiché dans le combo
        /// </summary>
        object Model { get; }
    }
}
