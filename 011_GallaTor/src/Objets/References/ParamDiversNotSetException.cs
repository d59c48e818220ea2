/*
 * Exception that carries a parameter code and a TypeValeurParam value: the public constructor
 * builds the message from a resource format string filled with the code and the type's enum member
 * name, then keeps both inputs as get-only properties.
 */
using System;
using System.Runtime.Serialization;
using GallaTor.Extensions;

namespace GallaTor.Objets.References
{
    [Serializable]
    public sealed class ParamDiversNotSetException : Exception
    {
        #region Constructors (2) 

        /// <summary>
        /// The type is written into the message by its enum member name, not by its number.
        /// </summary>
        public ParamDiversNotSetException(string codeParam, TypeValeurParam typeParam)
            : base(CB_Objets_References.ParamDiversNotSetException_New_Message.ToFormatInvariant(codeParam, Enum.GetName(typeof(TypeValeurParam), typeParam))) {
            Code = codeParam;
            TypeParametre = typeParam;
        }

        /// <summary>
        /// Constructor used with Serialization class
        /// </summary>
        /// <param name="info"> </param>
        /// <param name="context"> </param>
        private ParamDiversNotSetException(SerializationInfo info, StreamingContext context)
            : base(info, context) { }
        #endregion Constructors 
        #region Public Properties (2) 

        /// <summary>
        /// Set only by the public constructor.
        /// </summary>
        public string Code { get; }

        public TypeValeurParam TypeParametre { get; }
        #endregion Public Properties 
    }
}
