/*
 * Base type for dictionaries keyed by string that map each key to a Type; it adds no members of
 * its own.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.UI.Core
{
    [Serializable, SuppressMessage("Microsoft.Serialization", "CA2229:ImplementSerializationConstructors")]
    public abstract class BasePublipostageDictionary : Dictionary<string, Type>
    {
        protected BasePublipostageDictionary()
        { }
        /// <summary>
        /// Serialization constructor that hands the stored entries to the Dictionary base.
        /// </summary>
        protected BasePublipostageDictionary(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }
    }
}
