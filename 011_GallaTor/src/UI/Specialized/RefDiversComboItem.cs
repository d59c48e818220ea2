/*
 * Wraps a BaseRefDivers as a string-typed combo item, rejecting null and passing its ValRef,
 * LibRef and the reference itself to InitValues.
 */
using System;
using GallaTor.Objets.References;
using GallaTor.UI.Core;

namespace GallaTor.UI.Specialized
{
    public sealed class RefDiversComboItem : ComboItem<string, string>
    {
        public RefDiversComboItem(BaseRefDivers @ref)
        {
            if (@ref is null)
                throw new ArgumentNullException(nameof(@ref));

            InitValues(@ref.ValRef, @ref.LibRef, @ref);
        }
    }
}
