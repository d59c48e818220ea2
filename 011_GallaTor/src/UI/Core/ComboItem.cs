using System;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Représentation d'un élément de comboBox
    /// </summary>
    /// <typeparam name="TIdentifiant">Type d'indentifant unique</typeparam>
    /// <typeparam name="TDescription">Type de description</typeparam>
    public abstract class ComboItem<TIdentifiant, TDescription> : IComboBindableItem
    {
        /// <summary>
        /// Ctor protected
        /// </summary>
        protected internal ComboItem()
        {

        }

        /// <summary>
        /// Ctor protected
        /// </summary>
        /// <param name="id">Identifiant</param>
        /// <param name="description">Description</param>
        protected ComboItem(TIdentifiant id, TDescription description)
        {
            // Id and Description must not be null; InitValues throws ArgumentNullException if
            // either is.
            this.InitValues(id, description, null);
        }

        /// <summary>
        /// Ctor protected
        /// </summary>
        /// <param name="id">Identifiant</param>
        /// <param name="description">Description</param>
        /// <param name="model">Modele</param>
        protected ComboItem(TIdentifiant id, TDescription description, object? model)
        {
            // Model is optional and may be null. Id and Description still go through the same null
            // checks.
            this.InitValues(id, description, model);
        }

        /// <summary>
        /// Obtient la description de l'objet
        /// </summary>
        public TDescription Description { get; private set; }

        /// <summary>
        /// Obtient le nom de la propriété pour l'affichage (Description)
        /// </summary>
        public string DisplayMemberName
        {
            get
            {
                // This returns the property name ("Description"), not its value. A combo box uses
                // it as its display member, so renaming the property also changes what gets bound.
                return nameof(this.Description);
            }
        }

        /// <summary>
        /// Obtient l'identifiant de l'objet
        /// </summary>
        public TIdentifiant Id { get; private set; }

        /// <summary>
        /// Obtient l'objet du modele (le cas echeant)
        /// </summary>
        public object? Model { get; private set; }

        /// <summary>
        /// Obtient le nom de la propriété pour la valeur (Id)
        /// </summary>
        public string ValueMemberName
        {
            get
            {
                // This returns the name "Id" for binding the value member. It stays in step with
                // the property through nameof.
                return nameof(this.Id);
            }
        }

        /// <summary>
        /// Obtient le type de la propriété pour la valeur (int, string)
        /// </summary>
        [SuppressMessage("ApiDesign", "RS0030:Do not use banned APIs", Justification = "<En attente>")]
        [SuppressMessage("Usage", "CA2201:Ne pas lever des types d'exceptions réservés", Justification = "<En attente>")]
        public Type ValueMemberType
        {
            get
            {
                // This is the declared generic type, not the runtime type of the stored Id. For
                // example, with TIdentifiant = int it is always typeof(int).
                return typeof(TIdentifiant);
            }
        }

        /// <summary>
        /// Init protegée des propriétés
        /// </summary>
        /// <param name="id">Identifiant</param>
        /// <param name="description">Description</param>
        /// <param name="model">Modele (peut etre nul)</param>
        [CLSCompliant(false)]
        [MemberNotNull(nameof(Id), nameof(Description))]
        protected internal void InitValues(TIdentifiant id, TDescription description, object? model)
        {
            // For a value-type TIdentifiant this test is always false, so only reference or
            // nullable identifiers can be rejected here.
            if (id == null)
            {
                throw new ArgumentNullException(nameof(id));
            }

            if (description == null)
            {
                throw new ArgumentNullException(nameof(description));
            }

            // The values are assigned only after both checks pass, so a failed call leaves the
            // earlier values unchanged.
            this.Id = id;
            this.Description = description;
            // Model is stored as given, without any check. Null means the item has no model
            // attached.
            this.Model = model;
        }
    }
}
