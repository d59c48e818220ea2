using System;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;
using GallaTor.Objets.Services.Portail.Metier;
using static GallaTor.Extensions.StringExtensions;

namespace GallaTor.Objets.References
{
    /// <summary>
    /// Serves as a base class for all <see cref="IRefDivers" /> object types.
    /// </summary>
    [Serializable]
    public abstract class BaseRefDivers : DataEntity
    {
        #region Serialization

        protected BaseRefDivers(SerializationInfo info, StreamingContext context) : base(info, context) { }
        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context) { base.GetObjectData(info, context); }

        /// <summary>
        /// Writes after the base entity data, in the same order InternalDeserializeOwnedData reads:
        /// code, value, label, order.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            base.InternalSerializeOwnedData(writer, context);

            // ValRef is written and read as the second field; changing the order on one side
            // breaks existing streams.
            writer.WriteOptimized(this.CodeRef);
            writer.WriteOptimized(this.ValRef);
            writer.WriteOptimized(this.LibRef);
            writer.WriteOptimized(Ordre);
        }

        /// <summary>
        /// Reads must stay in step with InternalSerializeOwnedData field for field.
        /// </summary>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);

            this.CodeRef = reader.ReadOptimizedString();
            this.ValRef = reader.ReadOptimizedString();
            this.LibRef = reader.ReadOptimizedString();
            this.Ordre = reader.ReadOptimizedInt32();
        } 
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseRefDivers"/> class.
        /// </summary>
        protected BaseRefDivers()
        {
            // Strings start as empty rather than null, and Ordre starts at -1.
            this.CodeRef = string.Empty;
            this.ValRef = string.Empty;
            this.LibRef = string.Empty;
            // An Ordre of -1 marks that no order has been assigned.
            this.Ordre = -1;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseRefDivers" /> class and marks it as <see cref="DataEntityState.New" />.
        /// </summary>
        /// <param name="codeRef">Valeur pour <see cref="CodeRef" /></param>
        /// <param name="valRef">Valeur pour <see cref="ValRef" />.</param>
        /// <param name="libRef">Valeur pour <see cref="LibRef" />.</param>
        protected BaseRefDivers(string codeRef, string valRef, string libRef)
        {
            // Values are stored as given, so null is possible here, unlike in the parameterless
            // constructor.
            this.CodeRef = codeRef;
            this.ValRef = valRef;
            this.LibRef = libRef;

            // The order is not a constructor parameter; derived types set it through SetOrdre.
            this.Ordre = -1;
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref="BaseRefDivers" /> class.
        /// </summary>
        /// <param name = "dRow">The DataRow containing the Data to Initialize the entity (from the BD).</param>
        /// <param name="rowPosition">The position of the row within the DataTable object</param>
        [ExcludeFromCodeCoverage]
        protected BaseRefDivers(DataRow dRow, int rowPosition) : base(dRow, rowPosition) { }

        /// <summary>
        ///   Initializes a new instance of the <see cref="BaseRefDivers" />.
        /// </summary>
        /// <param name="dRow">The DataRow containing the Data to Initialize the entity (from the BD).</param>
        /// <param name="rowPosition">The position of the row within the DataTable object</param>
        [ExcludeFromCodeCoverage]
        protected BaseRefDivers(DataRow dRow, int rowPosition, bool bNoDatastateChangeToPersistant) : base(dRow, rowPosition, bNoDatastateChangeToPersistant) { }

        #region Properties
        /// <summary>
        ///   Retourne une déscription de l'entité
        /// </summary>
        /// <value>A formatted <see cref="string" /> which contains a human-readable representation of the <see cref="IdentiteEntiteMetier" /> object.</value>
        public override string IdentiteEntiteMetier => "{0} - {1}".ToFormatInvariant(CodeRef, ValRef);

        #endregion

        #region Overrides
        /// <summary>
        /// Produces the form "Type [Code - Value]" through IdentiteEntiteMetier.
        /// </summary>
        public override string ToString() => TypeEntiteMetier + " [" + IdentiteEntiteMetier + "]";
        #endregion

        #region Methods

        #region Attribute methods

        /// <summary>
        ///   Donne le code du référentiel ReferentielDivers.
        /// </summary>
        public string CodeRef { get; private set; }

        public string ValRef { get; private set; }

        public string LibRef { get; private set; }
        public int Ordre { get; private set; }

        #endregion

        /// <summary>
        /// Setters are protected so that only derived entity types can change these values.
        /// </summary>
        protected void SetCodeRef(string value) => this.CodeRef = value;
        protected void SetValeurRef(string value) => this.ValRef = value;
        protected void SetLibelleRef(string value) => this.LibRef = value;
        protected void SetOrdre(int value) => Ordre = value;

        #endregion        
    }
}
