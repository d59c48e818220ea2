using System;
using System.Runtime.CompilerServices;
using GallaTor.Extensions;

namespace GallaTor.Core
{
    /// <summary>
    /// Exception thrown by the DomainService when an object has an invalid <see cref="ObjectAccessModifiers">accesser modifier.</see>
    /// </summary>
    public class InvalidModifierException : Exception
    {
        #region Constructors

        public InvalidModifierException(Type type, ObjectAccessModifiers accessModifier,
            [CallerMemberName] string caller = "")
            : base(LansaVel.InvalidModifierException_Message.ToFormatInvariant(type.FullName, accessModifier.ToString(), caller))
        {
            AccessModifier = accessModifier;
            string? typeName = type.Name ?? "Unknown";
            TypeName = typeName;
        }

        #endregion

        #region Properties
        public string TypeName { get; private set; }

        /// <summary>
        /// Un des modifier d'accès aux objets
        /// <para>
        /// Ajouter cette propriété pour pourvoir récupérer l'exception si elle est de type InvalidModifierException
        /// </para>
        /// </summary>
        public ObjectAccessModifiers AccessModifier { get; private set; }
        #endregion
    }
}
