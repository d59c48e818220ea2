using GallaTor.UI.Core;
using GallaTor.Objets.References;
using System;
using System.Collections.Generic;

namespace GallaTor.UI.Specialized
{
    public sealed class RefDiversComboItemCollection : ComboItemCollection<string, string, RefDiversComboItem>
    {
        /// <summary>
        /// Both constructors pass false to the base class; what that flag controls is defined
        /// there.
        /// </summary>
        public RefDiversComboItemCollection() : base(false)
        {
        }

        public RefDiversComboItemCollection(IEnumerable<RefDiversComboItem> items) : base(false, items)
        {
        }

        /// <summary>
        /// Adds a new item to the collection with a combo item
        /// </summary>
        /// <remarks>This method is only a wrapper to ensure encapsulation. Calls <see cref="InnerAdd"/> in base class.</remarks>
        public void Add(BaseRefDivers @ref)
        {
            if (@ref is null)
                throw new ArgumentNullException(nameof(@ref));

            // Wraps each reference in a combo item so callers never build one themselves.
            InnerAdd(new RefDiversComboItem(@ref));
        }
    }
}
