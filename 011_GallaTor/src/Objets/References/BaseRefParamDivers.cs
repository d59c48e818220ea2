/*
 * Holds one reference parameter as a data entity: a code plus an optional text, date, number,
 * boolean flag and comment. The property setters are private, so derived classes fill the values
 * through the constructors or the protected Set methods. The same six values go through the fast
 * serializer, written and read back in one fixed order after the base entity's own data. The
 * entity's identity is its code alone, and ToString wraps that identity in the entity type name.
 */
using System;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;
using GallaTor.Objets.Services.Portail.Metier;

namespace GallaTor.Objets.References
{
    /// <summary>
    ///   Serves as a base class for all <see cref="IRefParamDivers" /> object types.
    /// </summary>
    [Serializable]
    public abstract class BaseRefParamDivers : DataEntity
    {
        #region Serialization

        protected BaseRefParamDivers(SerializationInfo info, StreamingContext context) : base(info, context) { }
        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context) { base.GetObjectData(info, context); }

        /// <summary>
        /// The write order here is the read order of InternalDeserializeOwnedData; changing one
        /// without the other shifts every value read after the change.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            // Base data goes first so the base read in InternalDeserializeOwnedData consumes it
            // before these fields.
            base.InternalSerializeOwnedData(writer, context);

            writer.WriteOptimized(this.CodeRef);
            writer.WriteOptimized(this.RefTexte);
            // The nullable values use WriteNullable so a missing date or number is kept as null
            // instead of a default value.
            writer.WriteNullable(this.RefDate);
            writer.WriteNullable(this.RefNombre);
            writer.Write(this.RefBoolean);
            writer.WriteOptimized(this.Commentaire);
        }

        /// <summary>
        /// Reads the values back in exactly the sequence InternalSerializeOwnedData wrote them.
        /// </summary>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);

            this.CodeRef = reader.ReadOptimizedString();
            this.RefTexte = reader.ReadOptimizedString();
            // ReadNullable gives back an object that is cast here; a stored null comes back as a
            // null DateTime? and not as DateTime.MinValue.
            this.RefDate = (DateTime?)reader.ReadNullable();
            this.RefNombre = (int?)reader.ReadNullable();
            this.RefBoolean = reader.ReadBoolean();
            this.Commentaire = reader.ReadOptimizedString();
        } 
        #endregion        

        /// <summary>
        /// Default state: both strings empty rather than null, no date, no number and a false flag.
        /// </summary>
        protected BaseRefParamDivers()
        {
            this.CodeRef = string.Empty;
            this.RefTexte = string.Empty;
            this.RefDate = null;
            this.RefNombre = null;
            this.RefBoolean = false;
            this.Commentaire = string.Empty;
        }

        /// <summary>
        /// Each argument is stored as given, with no check, so null strings or null date and number
        /// stay null.
        /// </summary>
        protected BaseRefParamDivers(string codeRef
                                   , string refTexte
                                   , DateTime? refDate
                                   , int? refNombre
                                   , bool refBoolean
                                   , string commentaire)
        {
            this.CodeRef = codeRef;
            this.RefTexte = refTexte;
            this.RefDate = refDate;
            this.RefNombre = refNombre;
            this.RefBoolean = refBoolean;
            this.Commentaire = commentaire;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseRefParamDivers"/> class.
        /// </summary>
        /// <param name="dRow">The d row.</param>
        /// <param name="rowPosition">The row position.</param>
        [ExcludeFromCodeCoverage]
        protected BaseRefParamDivers(DataRow dRow, int rowPosition) : base(dRow, rowPosition) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseRefParamDivers"/> class.
        /// </summary>
        /// <param name="dRow">The d row.</param>
        /// <param name="rowPosition">The row position.</param>
        /// <param name="bNoDatastateChangeToPersistant">if set to <c>true</c> [b no datastate change to persistant].</param>
        [ExcludeFromCodeCoverage]
        protected BaseRefParamDivers(DataRow dRow, int rowPosition, bool bNoDatastateChangeToPersistant) : base(dRow, rowPosition, bNoDatastateChangeToPersistant) { }

        #region Properties
        /// <summary>
        /// Retourne une déscription de l'entité.
        /// </summary>
        /// <value>A formatted <see cref="string" /> which contains a human-readable representation of the <see cref="IdentiteEntiteMetier" /> object.</value>
        public override string IdentiteEntiteMetier => CodeRef;

        #endregion

        #region Overrides
        /// <summary>
        /// With CodeRef set to "ABC", the result is TypeEntiteMetier followed by " [ABC]".
        /// </summary>
        public override string ToString() => TypeEntiteMetier + " [" + IdentiteEntiteMetier + "]";
        #endregion

        #region Methods

        #region Attribute methods

        /// <summary>
        ///   Donne le code du référentiel ReferentielDivers.
        /// </summary>
        public string CodeRef { get; private set; }

        public string RefTexte { get; private set; }

        /// <summary>
        /// Null means that no date is set; the parameterless constructor leaves it null.
        /// </summary>
        public DateTime? RefDate { get; private set; }

        /// <summary>
        /// Null means that no number is set, as distinct from zero.
        /// </summary>
        public int? RefNombre { get; private set; }

        public bool RefBoolean { get; private set; }

        public string Commentaire { get; private set; }

        #endregion

        /// <summary>
        /// These setters are the only way a derived class can change the values after construction;
        /// each one overwrites the value without any check.
        /// </summary>
        protected void SetCodeRef(string value) => this.CodeRef = value;
        protected void SetRefTexte(string value) => this.RefTexte = value;
        protected void SetRefDate(DateTime? value) => this.RefDate = value;        
        protected void SetRefNombre(int? value) => this.RefNombre = value;        
        protected void SetRefBoolean(bool value) => this.RefBoolean = value;        
        protected void SetCommentaire(string value) => this.Commentaire = value;        

        #endregion        
    }
}
