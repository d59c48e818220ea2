using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using GallaTor.Core;
using GallaTor.Extensions;
using System.Globalization;

namespace GallaTor.Model
{
    /// <summary>
    /// Couche Model de type MVC (Model-View-Controller)
    /// </summary>
    /// <typeparam name="T">Type de POCO correspondant</typeparam>
    /// <threadsafety instance="false" static="false"/>
    [Obsolete("Cette classe est obsolète et elle va être retirée dans une prochaine version")]
    public abstract class ModelBase<T> : GallaTor.DesignPatterns.Mvvm.Model.ModelBase
        , IEditableObject
        , IDataErrorInfo
        where T : PocoBase
    {
        #region Editable Objet Implementation

        /// <summary>
        /// La cache de valeurs d'édition
        /// </summary>
        /// <typeparam name="PropertyInfo">Information sur la propriété en jeu</typeparam>
        /// <typeparam name="Object">L'objet d'origine dans la propriété</typeparam>
        /// <returns></returns>
        /// <remarks></remarks>
        private Dictionary<PropertyInfo, object> _editValueCache;

        /// <summary>
        /// Identifiant unique de l'Entité en mémoire
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="false" />
        public Guid EntityId { get; private set; }

        /// <summary>
        /// Indique si la propriété est en mode d'edition
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="false" />
        public bool IsEditMode { get; private set; }

        /// <summary>
        /// Indique si la propriété est modifié
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="false" />
        public bool IsEdited { get; private set; }

        /// <summary>
        /// Fonction éphémère pour la version transitoire
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="false" />
        public bool AutoEdit { get; set; }

        /// <summary>
        /// Permet de signaler l'inclusion en mode d'edition
        /// </summary>
        /// <remarks>Quand la propriété est modifié et l'objet est en mode édition, le IsEdited se met à jour automatiquement</remarks>
        /// <threadsafety category="UICentric" />
        private void Editable_PropertyChanged(PropertyChangedEventArgs e)
        {
            // Changes made outside edit mode do not mark the object as edited.
            if (this.IsEditMode)
            {
                this.IsEdited = true;
            }
        }

        /// <summary>
        /// Réalise le mécanisme automatique d'edition avant changement d'une propriété
        /// </summary>
        /// <remarks>Si AutoEdit est True, démarre le mode d'edition</remarks>
        /// <threadsafety category="UICentric" />
        private void Editable_PropertyChanging(PropertyChangingEventArgs e)
        {
            //S'il s'agit d'une nouvelle modification
            if (this.AutoEdit & this.IsEditMode == false)
            {
                //On met l'édition en cours
                this.BeginEdit();
            }
        }

        /// <summary>
        /// Shared by every subclass and keyed by the runtime type; the list is computed once for
        /// each type.
        /// </summary>
        private static readonly Dictionary<Type, IEnumerable<PropertyInfo>> _propertiesCache = new Dictionary<Type, IEnumerable<PropertyInfo>>();
        private static readonly object _lock = new object();

        /// <summary>
        /// Démarrage du mode d'edition
        /// </summary>
        /// <threadsafety category="UICentric" />
        public void BeginEdit()
        {
            //Si déjà en édition, quitte
            if (this.IsEditMode)
                return;

            this.IsEditMode = true;

            //Prend note de l'état des propriétés modifiables dans le cas au on fasse une annulation
            IEnumerable<PropertyInfo> props = this.GetClassProperties();
            // Snapshots every public read/write property so that CancelEdit can restore it. The
            // values are references, so changes made inside a referenced object are not undone.
            this._editValueCache = props.ToDictionary(pr => pr, p => p.GetValue(this, null));
        }

        /// <summary>
        /// Annule les modifications
        /// </summary>
        /// <remarks>Mais semble-t-il, il est possible que cette propriété ne fonctionne pas encore pour tous les cas...</remarks>
        /// <threadsafety category="UICentric" />
        public void CancelEdit()
        {
            //Si en mode d'edition ET LA propriété a été modifié
            if (this.IsEditMode & this.IsEdited)
            {
                //Replace toutes les propriétés dans l'état avant le mode d'edition (fonctionne sur NullableValue)
                IEnumerable<PropertyInfo> props = this.GetClassProperties();
                foreach (PropertyInfo p in props)
                {
                    // Restoring each value raises change notifications again while IsEditMode is
                    // still true, which sets IsEdited back to true until the lines below clear it.
                    p.SetValue(this, this._editValueCache[p], null);
                }

                //Vide
                this._editValueCache = null;
                //Désactive  la mode l'edition
                this.IsEdited = false;
                this.IsEditMode = false;
            }
            else
            {
                // With nothing edited, cancel simply leaves edit mode.
                this.EndEdit();
            }
        }

        /// <summary>
        /// Permet de mettre fin au mode d'edition
        /// </summary>
        /// <threadsafety category="UICentric" />
        public void EndEdit()
        {
            //Si déjà non édité, quitte
            if (this.IsEditMode == false)
                return;

            //Vide
            this._editValueCache = null;

            this.IsEdited = false;
            this.IsEditMode = false;
        }

        /// <summary>
        /// La fonction qui récupère la liste de propriété de façon optimisé ( à moins de faire l'appel depuis plusieurs threads en même temps)
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="true" />
        private IEnumerable<PropertyInfo> GetClassProperties()
        {
            // Reads the cache without taking the lock, then checks again under the lock before
            // adding, so Add never sees a duplicate key.
            if (_propertiesCache.TryGetValue(this.GetType(), out IEnumerable<PropertyInfo> props) == false)
            {
                lock (_lock)
                {
                    if (_propertiesCache.TryGetValue(this.GetType(), out props))
                    {
                        return props;
                    }

                    // The sequence is lazy and gets re-enumerated on each use, so the reflection
                    // runs on every call.
                    props = this.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance)
                    .Where(p => p.CanRead & p.CanWrite);

                    _propertiesCache.Add(this.GetType(), props);
                    return props;
                }
            }
            else
            {
                return props;
            }
        }

        #endregion

        #region IDataErrorInfo Implementation

        /// <summary>
        /// Variable pour containe moi les Errors de validation globale pour l'entité
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        private string _errors;

        /// <summary>
        /// Peut servir à remplacer le contenu de l'erreur présent
        /// </summary>
        /// <param name="listeErreurs">Liste d'erreurs à placer.</param>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="false" />
        public void ReplaceGlobalValidationErrors(Collection<string> listeErreurs)
        {
            if (listeErreurs == null)
            {
                throw new ArgumentNullException(nameof(listeErreurs));
            }

            // Each entry is preceded by a newline, so the text starts with a newline: {"a","b"}
            // gives "\na\nb". An empty list gives an empty string.
            this._errors = listeErreurs.Aggregate(string.Empty, (agg, err) => agg + Environment.NewLine + err);

            this.RaisePropertyChanged(nameof(IDataErrorInfo.Error));
        }

        /// <summary>
        /// Obtient le erreur de validation pour cet objet dans son entier
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        /// <threadsafety static="true" instance="false" />
        public string Error
        {
            get
            {
                // Starts from the global errors and appends every non-empty per-property entry,
                // each after a newline.
                return this._validationErrors.Values.Where(err => !string.IsNullOrEmpty(err)).Aggregate(this._errors, (agg, err) => agg + Environment.NewLine + err);
            }
        }

        /// <summary>
        /// Obtient le message d'erreur pour la propriété spécifié.
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks>Ne peut pas fonctionner si la valeur est srockée dans un champs qui ne correspond pas au nom de la propriété (par exemple à l'aide la syntaxe automatique)</remarks>
        /// <threadsafety static="true" instance="false" />
        public string this[string columnName]
        {
            get
            {
                // Gives null for a property that has never been validated.
                this._validationErrors.TryGetValue(columnName, out string errorString);
                return errorString;
            }
        }

        /// <summary>
        /// Cache pour les erreurs de validation
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        private readonly Dictionary<string, string> _validationErrors = new Dictionary<string, string>();

        /// <summary>
        /// Valide la propriété par rapport à son attribut
        /// </summary>
        /// <param name="e">Provoque l'événement de validation</param>
        /// <remarks></remarks>
        /// <threadsafety category="UICentric" />
        private void ValidateProperty(PropertyChangedEventArgs e)
        {
            string propertyName = e.PropertyName;
            // Skipping HasValidationErrors stops the notification raised at the end of this method
            // from validating itself again.
            if (string.IsNullOrEmpty(propertyName) || propertyName == nameof(this.HasValidationErrors))
            {
                return;
            }

            // Validator uses MemberName to find the validation attributes of that property.
            ValidationContext context = new ValidationContext(this, null, null) { DisplayName = propertyName, MemberName = propertyName };
            ICollection<ValidationResult> validationResultsRef = new List<ValidationResult>();

            PropertyInfo oProp = this.GetType().GetProperty(propertyName);
            // Names that are not public properties, such as a whole-object refresh notification,
            // are ignored.
            if (oProp == null)
            {
                return;
            }
            object valueProp = oProp.GetValue(this, null);
            Validator.TryValidateProperty(valueProp, context, validationResultsRef);

            string errorMessageRef = string.Empty;
            // signaler toutes les erreurs
            StringBuilder builder = new StringBuilder();
            builder.Append(errorMessageRef);
            foreach (ValidationResult item in validationResultsRef)
            {
                // The first message is appended as is and later ones after a newline, so the text
                // has no leading separator.
                if (string.IsNullOrEmpty(errorMessageRef))
                {
                    errorMessageRef = item.ErrorMessage;
                    builder.Append(item.ErrorMessage);
                }
                else
                    builder.Append(Environment.NewLine + item.ErrorMessage);
            }
            errorMessageRef = builder.ToString();
            if (!string.IsNullOrEmpty(errorMessageRef))
                errorMessageRef = string.Format(CultureInfo.InvariantCulture, "[{0}]:{1}", propertyName, errorMessageRef);
            //On rajoute un message d'anomalie
            this._validationErrors[propertyName] = errorMessageRef;
            this.RaisePropertyChanged(nameof(this.HasValidationErrors));
        }

        /// <summary>
        /// Indique si des erreurs de validation sont présentes
        /// </summary>
        /// <remarks></remarks>
        public bool HasValidationErrors
        {
            get
            {
                // Note that this is true when Error is not empty.
                return !string.IsNullOrEmpty(this.Error) || this._validationErrors.Values.Any(err => !string.IsNullOrEmpty(err));
            }
        }

        #endregion

        #region Model Implementation

        /// <summary>
        /// Constructeur par défaut de l'objet
        /// </summary>
        /// <remarks></remarks>
        protected ModelBase()
        {
            this.AutoEdit = false;
            this._errors = string.Empty;

            this.IsEditMode = false;
            this.IsEdited = false;
        }

        /// <summary>
        /// Constructeur de l'objet
        /// </summary>
        /// <param name="data">Donnée à mettre dans le Model</param>
        /// <param name="dataPersisted">Si la donnée est présente dans la SQL  True, sinon False</param>
        /// <remarks></remarks>
        protected ModelBase(T data, bool dataPersisted) : this()
        {
            // Lève une exception en cas de valeur introuvable
            if (data == null)
            {
                // Runs after this(), so the defaults set there already apply.
                throw new ArgumentNullException(nameof(data));
            }

            this._deleted = false;
            this.AutoEdit = false;

            this.EntityId = Guid.NewGuid();

            if (dataPersisted)
            {
                this.InitPersistedData(data);
            }
            else
            {
                this.InitNonPersistedData(data);
            }
        }

        /// <summary>
        /// Déclenche le mode d'edition automatique avant le changement d'une propriété
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        protected override void OnPropertyChanging(PropertyChangingEventArgs e)
        {
            base.OnPropertyChanging(e);
            this.Editable_PropertyChanging(e);
        }

        /// <summary>
        /// Valide la propriété et signale la modification en mode d'edition
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // Base notification first, then validation, then marking as edited.
            base.OnPropertyChanged(e);
            this.ValidateProperty(e);
            this.Editable_PropertyChanged(e);
        }

        /// <summary>
        /// Retourne les donnée applicable au Domain Model
        /// </summary>
        /// <returns>Données de type application affectées evt. par les opération du Model</returns>
        /// <remarks></remarks>
        protected T InnerData { get; private set; }

        /// <summary>
        /// Retourne un clone des données associées au modèle  (à implémenter potentiellement dans la classe)
        /// </summary>
        /// <returns></returns>
        public T ExtractCurrentData()
        {
            // MemberwiseClone is shallow, so reference-type members are shared with the model.
            return (T)this.InnerData.Clone();
        }

        /// <summary>
        /// Provoque l'événement que le chargement va débuter
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        /// <remarks></remarks>
        protected virtual void OnDataLoading(EventArgs e)
        {
        }

        /// <summary>
        /// Provoque l'événement lorsque les données sont prêtes
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        /// <remarks></remarks>
        protected virtual void OnDataLoaded(EventArgs e)
        {
        }

        /// <summary>
        /// Permet d'initialiser les données pour la donnée applicable au Domain Model
        /// </summary>
        /// <param name="data">L'objet de données permetteant d'initialiser le mode</param>
        /// <remarks>Cette donnée est de type Application (PocoBase) à l'opposé de la donnée du Domain (BaseEntity)</remarks>
        protected void InitNonPersistedData(T data)
        {
            if (data == null)
            {
                throw new ArgumentNullException(nameof(data));
            }

            this.OnDataLoading(new EventArgs());

            //Si la donnée n'est pas persisté, on la copie à donnée d'origine
            this.InnerData = (T)data.Clone();
            this.PersistedData = null;
            // Changing is raised before and Changed after the switch, so listeners see DataState
            // move to Detached.
            this.RaisePropertyChanging(nameof(this.DataState));
            this.RaisePropertyChanging(nameof(this.UpdateAction));
            this._initialData = (T)data.Clone();
            this.RaisePropertyChanged(nameof(this.DataState));
            this.RaisePropertyChanged(nameof(this.UpdateAction));

            this.OnDataLoaded(new EventArgs());
        }

        /// <summary>
        /// Cette donnée cloné permet de voir les changements $apporté à la donnée originale
        /// </summary>
        /// <returns>Données de type application affectées evt. par les opération du Model</returns>
        /// <remarks></remarks>
        protected T PersistedData { get; private set; }

        /// <summary>
        /// Donnée initial du Model
        /// </summary>
        /// <remarks></remarks>
        private T _initialData;

        /// <summary>
        /// Permet d'initialiser les données si les données sont persistées
        /// </summary>
        /// <param name="data">L'objet de données permetteant d'initialiser le mode</param>
        /// <remarks></remarks>
        protected void InitPersistedData(T data)
        {
            if (data == null)
            {
                throw new ArgumentNullException(nameof(data));
            }

            this.OnDataLoading(new EventArgs());

            //Si les données sont persistés, on cloné 
            this.InnerData = (T)data.Clone();
            // Persisted: PersistedData is the baseline for Modified and for UndoChanges, and
            // _initialData is no longer used.
            this._initialData = null;
            this.RaisePropertyChanging(nameof(this.DataState));
            this.RaisePropertyChanging(nameof(this.UpdateAction));
            this.PersistedData = (T)data.Clone();
            this.RaisePropertyChanged(nameof(this.DataState));
            this.RaisePropertyChanged(nameof(this.UpdateAction));

            this.OnDataLoaded(new EventArgs());
        }

        /// <summary>
        /// Est True si Data contient des données sinon est False
        /// </summary>
        /// <returns>True si les donnée est persisté</returns>
        /// <remarks></remarks>
        protected bool IsDataPersited
        {
            get
            {
                return this.PersistedData != null;
            }
        }

        /// <summary>
        /// Etat actuel des données dans le Model
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public ModelDataStates DataState
        {
            get
            {
                // Detached takes precedence, so an object that was never persisted is never
                // Deleted or Modified.
                if (this.IsDataPersited == false)
                {
                    return ModelDataStates.Detached;
                }
                else if (this._deleted)
                {
                    return ModelDataStates.Deleted;
                }
                else if (ObjectComparer.ValueEquals(this.InnerData, this.PersistedData) == false)
                {
                    return ModelDataStates.Modified;
                }
                else
                {
                    return ModelDataStates.Unchanged;
                }
            }
        }

        /// <summary>
        /// Action restant a appliquer pour dans le pour une commande Update de la base de donnée
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public DBUpdateActions UpdateAction
        {
            get
            {
                // Detached maps to Add because new data still has to be inserted.
                switch (this.DataState)
                {
                    case ModelDataStates.Unchanged:
                        return DBUpdateActions.Ignore;
                    case ModelDataStates.Detached:
                        return DBUpdateActions.Add;
                    case ModelDataStates.Modified:
                        return DBUpdateActions.Modify;
                    case ModelDataStates.Deleted:
                        return DBUpdateActions.Delete;
                    case ModelDataStates.None:
                        throw new InvalidOperationException();
                    default:
                        throw new InvalidOperationException();
                }
            }
        }

        /// <summary>
        /// Provoque l'événement quand l'item est supprimé
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        /// <threadsafety category="UICentric" />
        protected virtual void OnDeletion(CancelEventArgs e)
        {
        }

        /// <summary>
        /// Provoque l'événement quand l'Objet a été supprimé
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        /// <remarks></remarks>
        protected virtual void OnDeleted(EventArgs e)
        {
        }

        /// <summary>
        /// Flag de suppression d'une données
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool _deleted;

        /// <summary>
        /// Supprime un item de la liste des sources
        /// </summary>
        /// <returns>Vrai si la suppression s'est effectué</returns>
        /// <threadsafety category="UICentric" />
        public bool Delete()
        {
            //Si l'objet a déjà été supprimé, sortir (Expected)
            if (this._deleted)
            {
                // Deleting twice still counts as success.
                return true;
            }
            //Si la donnée n'est pas persistée, la suppression n'est pas effectuée
            if (this.IsDataPersited == false)
            {
                // Data that was never persisted has no row to delete, so the call is refused.
                return false;
            }

            CancelEventArgs e = new CancelEventArgs();
            this.OnDeletion(e);
            //Sortir si l'annulation est demandé
            if (e.Cancel == true)
            {
                return false;
            }

            this.RaisePropertyChanging(nameof(this.DataState));
            this.RaisePropertyChanging(nameof(this.UpdateAction));
            this._deleted = true;
            this.RaisePropertyChanged(nameof(this.DataState));
            this.RaisePropertyChanged(nameof(this.UpdateAction));
            this.OnDeleted(new EventArgs());

            return true;
        }

        /// <summary>
        /// Provoque l'événement que l'annulation de modification est prête à débuter
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        /// <remarks></remarks>
        protected virtual void OnUndoingChanges(CancelEventArgs e)
        {
        }

        /// <summary>
        /// Provoque l'événement une fois l'annulation de modification terminé
        /// </summary>
        /// <param name="e">Argument de l'événement</param>
        /// <remarks></remarks>
        protected virtual void OnUndoneChanges(EventArgs e)
        {
        }

        /// <summary>
        /// Annule les changements apporté à l'objet
        /// </summary>
        /// <threadsafety category="UICentric" />
        public void UndoChanges()
        {
            CancelEventArgs e = new CancelEventArgs();
            this.OnUndoingChanges(e);
            //Sortir si l'annulation est demandé
            if (e.Cancel == true)
            {
                return;
            }

            // The notification takes no name, so every bound property is refreshed after InnerData
            // is replaced.
            this.RaisePropertyChanging();
            // Restores a copy of the baseline, so the baseline itself is never edited. If no data
            // was ever loaded, both sources are null and this throws.
            this.InnerData = this.IsDataPersited ? (T)this.PersistedData.Clone() : (T)this._initialData.Clone();
            //Annule la suppression d'une entrée
            this._deleted = false;
            this.RaisePropertyChanged();

            this.OnUndoneChanges(new EventArgs());
        }

        #endregion
    }
}
