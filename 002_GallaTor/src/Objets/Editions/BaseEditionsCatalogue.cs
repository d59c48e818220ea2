using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using GallaTor.Extensions;
using GallaTor.UI.Core;

namespace GallaTor.Objets.Editions
{
	/// <summary>
	/// Body de la classe de gestion des éditions, souvent sous forme de catalogue, d'inventaire.
	/// </summary>
    public abstract class BaseEditionsCatalogue<TModele> where TModele : BaseModeleEdition
    {
        private Boolean _scanDependentAssemblies;
        private Type _baseEditionsType;
		private Type _baseMonoGroupEditionsType;
		private Type _baseArchiveEditionType;
        
        /// <summary>
        /// Le nom complet de l'assembly qui cotient les éditions
        /// </summary>
        public String AssemblyFullName { get; private set; }

        /// <summary>
        /// Le dictionnaire des éditions du catalogue
        /// </summary>
        public Dictionary<Int32, TModele> Dictionary { get; private set; }

		/// <summary>
		/// <para>Constructeur de l'inventaire des éditions.</para>
		/// </summary>
		/// <param name="curAssembly">Assembly de l'applicatif qui instancie l'inventaire des éditions.</param>
        /// <param name="scanDependentAssemblies">Vrai si on veut parcourir les assembly dépendants ou pas</param>
        /// <param name="baseEditionType">Type de la class de base des éditions à detecter</param>
		protected BaseEditionsCatalogue(Assembly curAssembly, Boolean scanDependentAssemblies, Type baseEditionType)
        {
			if (curAssembly == null)
                throw new ArgumentNullException("curAssembly");

			AssemblyFullName = curAssembly.FullName;
            _scanDependentAssemblies = scanDependentAssemblies;
			_baseEditionsType = baseEditionType;
			
			if (baseEditionType == null)
				throw new ArgumentNullException("baseEditionType");
		}
		
		/// <summary>
		/// <para>Constructeur de l'inventaire des éditions.</para>
		/// </summary>
		/// <param name="curAssembly">Assembly de l'applicatif qui instancie l'inventaire des éditions.</param>
        /// <param name="scanOtherAssemblies">Vrai si on veut parcourir les assembly dépendants ou pas</param>
        /// <param name="baseEditionType">Type de la class de base des éditions à detecter</param>
		protected BaseEditionsCatalogue(Assembly curAssembly, Boolean scanOtherAssemblies, Type baseEditionType, Type baseMonoGroupEditionType, Type baseArchiveEditionType)
        {
			if (curAssembly == null)
                throw new ArgumentNullException("curAssembly");

			AssemblyFullName = curAssembly.FullName;
            _scanDependentAssemblies = scanOtherAssemblies;
			_baseEditionsType = baseEditionType;
			_baseMonoGroupEditionsType = baseMonoGroupEditionType;
			_baseArchiveEditionType = baseArchiveEditionType;
			
			if (baseEditionType == null)
				throw new ArgumentNullException("baseEditionType");
			
			if (baseMonoGroupEditionType == null)
				throw new ArgumentNullException("baseMonoGroupEditionType");

			if (baseArchiveEditionType == null)
				throw new ArgumentNullException("baseArchiveEditionType");
		}
		
		/// <summary>
		/// <para>Créer une instance de l'édition à partir d'un publipostage sans instanciation normale</para>
		/// <para>Ce mécanisme est appliqué aux éxtraits d'éditions de plusieurs occurences d'entités
		/// dans une même grande édition globale. Par exemple les quémandeurs apparaissants dans les quémanges gérés
		/// en lots sur un même tirage d'édition.</para>
		/// </summary>
        protected abstract TModele InstancierModele(Object publipostage);

        /// <summary>
        /// <para>Charger les informations sur les éditions par instanciation.
        /// Méthode du template pattern.</para>
        /// </summary>
        protected void InternalLoadEditions()
        {
			Dictionary = new Dictionary<Int32, TModele>();

			try
			{

				#region Charger les catalogues d'éditions

				List<String> listeProjets = new List<String>();

				// Charges les éditions du projet en cours d'édition
				listeProjets.Add(AssemblyFullName);

				// Charger les éditions des autres assemblies
				if (_scanDependentAssemblies)
				{
					foreach (Assembly curAssembly in AppDomain.CurrentDomain.GetAssemblies())
					{
						foreach (AssemblyName refAssembly in curAssembly.GetReferencedAssemblies())
						{
							if ((refAssembly.FullName ?? String.Empty) ==
								(AssemblyFullName ?? String.Empty))
							{
								listeProjets.Add(curAssembly.FullName);
							}
						}
					}
				}

				// Récupérer les éditions des différents projets courants
				foreach (String itProjet in listeProjets)
				{
					Assembly curAssembly = Assembly.Load(itProjet);

					foreach (Type itType in curAssembly.GetTypes())
					{
						Boolean hitType = false;
						
						#region Détection d'une édition unique

						if (itType.IsSubClassOfType(_baseEditionsType) && itType.IsSealed)
						{
							hitType = true;
						}

						#endregion

						#region Détection d'une édition regroupée (mono-group)

						if (!hitType && _baseMonoGroupEditionsType != null)
						{
							if (itType.IsSubClassOfType(_baseMonoGroupEditionsType) && itType.IsSealed)
							{
								hitType = true;
							}
						}
						

						#endregion
						
						#region Détection d'une édition en archive

						if (!hitType && _baseArchiveEditionType != null)
						{
							if (itType.IsSubClassOfType(_baseArchiveEditionType) && itType.IsSealed)
							{
								hitType = true;
							}
						}
						

						#endregion
						
						#region Instancier

						if (hitType)
						{
							Object curEdition = itType.CreateInstance();

							if (curEdition == null)
							{
                                throw new InvalidOperationException(
                                    CB_Objets_Editions.BaseEditionsCatalogue_InternalLoadEditions_InvalidOperationException.ToFormatInvariant(itType.FullName));
							}

							TModele currentEdition = InstancierModele(curEdition);

							if (currentEdition != null)
							{
								if (Dictionary.ContainsKey(currentEdition.CodeModele))
								{
#if DEBUG
									// Signaler une double-occurence à résoudre !
									Debugger.Break();
#endif
								}

								Dictionary.Add(currentEdition.CodeModele, currentEdition);
							}
						}

						#endregion
					}
				}

				#endregion
			}
			catch (ArgumentException argExcept)
			{
				this.Dictionary = new Dictionary<Int32, TModele>();
                UserMessage.MessageException(argExcept);
			}
			catch (System.NotSupportedException notConfigExcept)
			{
				this.Dictionary = new Dictionary<Int32, TModele>();
				UserMessage.MessageException(notConfigExcept);
			}
			catch (AmbiguousMatchException ambigMatchExcept)
			{
				this.Dictionary = new Dictionary<Int32, TModele>();
				UserMessage.MessageException(ambigMatchExcept);
			}
		}

        /// <summary>
        /// <para>Méthode d'accès à une édition.</para>
        /// <para>Si les editions n'ont pas été instanciées, l'exception
        /// <see cref="InvalidOperationException"/> est levée.</para>
        /// </summary>
        /// <param name="idEdition">Identifiant de l'édition.</param>
        /// <returns>L'instance de l'édition.</returns>
        public TModele GetEdition(Int32 idEdition)
        {
            if (Dictionary == null)
			{
                throw new InvalidOperationException(CB_Objets_Editions.BaseEditionsCatalogue_GetEdition_InvalidOperationException);
			}

			Dictionary<Int32, TModele> dic = Dictionary;
			
            if (dic.ContainsKey(idEdition))
            {
                return dic[idEdition];
            }
            
            UserMessage.MessageCritical(
				CB_Objets_Editions.BaseEditionsCatalogue_GetEdition_ModelNotFound_Titel,
				CB_Objets_Editions.BaseEditionsCatalogue_GetEdition_ModelNotFound_Message.ToFormatInvariant(idEdition));
            
			return null;
		}
	}
}
