using System;

using GallaTor.Config;
using GallaTor.Domain.Authorization;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using ApplicationId = GallaTor.Domain.Authorization.StrongIds.ApplicationId;
using GallaTor.Logging;
using GallaTor.Objets.Security;
using GallaTor.UI.Core;

using Microsoft.Extensions.Logging;

namespace GallaTor.Hosting
{
	/// <summary>
	/// Une API h'ritant de cette interface doit impliquer un singleton (DI), contenant les paramtres de l'app o en runtime
	/// </summary>
	public interface IBaseAppSettings : IPermissionGranting
	{
		ApplicationId AppId { get; }

		string AppCode { get; }

		/// <summary>
		/// Le nom de l'application
		/// </summary>
		string AppNom { get; }

		/// <summary>
		/// Flag qui enregistre si l'impression est activée par l'API
		/// </summary>
		bool PrintingEnabled { get; set; }

		/// <summary>
		/// Flag qui enregistre si l'historisation est activée par l'API
		/// </summary>
		bool HistorisationEnabled { get; set; }

		/// <summary>
		/// Flag qui enregistre si le mode test de l'API est activé
		/// </summary>
		bool ModeTest { get; }

		/// <summary>
		/// Méthodes et propriétés d'extension permettant de récupérer les informations d'assemblage de l'exe
		/// </summary>
		IProgramInfo ExeInfo { get; }

		/// <summary>
		/// Infos Windows de l'utilisateur connecté
		/// </summary>
		IUser User { get; }

		/// <summary>
		/// Mot de passe AD permettant d'accèder à certains lecteurs réseau où il peut y avoir imposition d'authentification
		/// </summary>
		[HideInLog]
		string AdGenericPassword { get; }

		bool IsRunningAppTesteur { get; set; }

		/// <summary>
		/// Est-on en train d'utiliser un vrai user en bonne et du forme ?
		/// </summary>
		bool IsRealUser { get; }

		/// <summary>
		/// Méthode à appeler en début d'application afin de charger les paramètres
		/// </summary>
		void ApplicationStart(StartToken startToken);

		/// <summary>
		/// Retourne l'objet modèle d'application de l'instance d'app
		/// </summary>
		/// <returns></returns>
		IApplication GetApplicationModel();

		/// <summary>
		/// Permet à une app externe ayant déjà une session d'User de set cet User dans l'instance d'IBaseAppSettings de GallaTor cross projets
		/// </summary>
		/// <param name="user"></param>
		/// <param name="permissionSet"></param>
		/// <param name="isRealUser"></param>
		void SetUser(IUser user, PermissionSet permissionSet, bool isRealUser);
	}
}
