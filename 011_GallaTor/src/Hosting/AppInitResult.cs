using System;
using System.IO.Abstractions;

namespace GallaTor.Hosting;

/// <summary>
/// Fournit les informations pour le démarrage de l'application.
/// </summary>
public sealed class AppInitResult
{
    #region Constructors

    /// <summary>
    /// Contructeur par défaut pour les actions non spécifiques.
    /// </summary>
    /// <param name="action">Type d'action pour cette instance.</param>
    public AppInitResult(AppInitAction action)
    {
        Action = action;
        Updater = null;
    }

    /// <summary>
    /// Contructeur qui permet de spécifier un utilitaire de mise à jour à lancer.
    /// </summary>
    /// <param name="updater">Prorgamme à lancer avant de démarrer l'application.</param>
    public AppInitResult(IFileInfo updater)
    {
        // This constructor always sets RunUpdater, so Updater is set only for that action.
        Action = AppInitAction.RunUpdater;
        Updater = updater;
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// Permet de récupérer l'action à effectuer au démarrage de l'application.
    /// </summary>
    public AppInitAction Action { get; private set; }

    /// <summary>
    /// Si la propriété <see cref="Action"/> a pour valeur
    /// <see cref="AppInitAction.RunUpdater"/>, l'utilitaire de mise à jour sera
    /// référencé dans cette propriété.
    /// </summary>
    public IFileInfo? Updater { get; private set; }

    #endregion

    #region Static Members

    /// <summary>
    /// Construit une nouvelle instance d'AppInitResult pour lancer l'application.
    /// </summary>
    /// <param name="path">
    /// Chemin à choisir pour la configuration et le démarrage de l'application.
    /// </param>
    /// <returns>Une nouvelle instance d'AppInitResult.</returns>
    public static AppInitResult ContinueLoading(int path) => path switch
    {
        0 => new AppInitResult(AppInitAction.ContinueLoading),
        1 => new AppInitResult(AppInitAction.ContinueLoadingOpt1),
        2 => new AppInitResult(AppInitAction.ContinueLoadingOpt2),
        3 => new AppInitResult(AppInitAction.ContinueLoadingOpt3),
        4 => new AppInitResult(AppInitAction.ContinueLoadingOpt4),
        5 => new AppInitResult(AppInitAction.ContinueLoadingOpt5),
        6 => new AppInitResult(AppInitAction.ContinueLoadingOpt6),
        7 => new AppInitResult(AppInitAction.ContinueLoadingOpt7),
        8 => new AppInitResult(AppInitAction.ContinueLoadingOpt8),
        9 => new AppInitResult(AppInitAction.ContinueLoadingOpt9),
        _ => throw new ArgumentOutOfRangeException(paramName: nameof(path), message:"La valeur doit être comprise entre 0 et 9."),
    };

    /// <summary>
    /// Construit une nouvelle instance d'AppInitResult pour lancer l'utilitaire de mise à jour.
    /// </summary>
    /// <param name="updater">
    /// Utilitaire de mise à jour qui doit être lancé au démarrage de l'application.
    /// </param>
    /// <returns>Une nouvelle instance d'AppInitResult.</returns>
    public static AppInitResult RunUpdater(IFileInfo updater)
    {
        return new AppInitResult(updater);
    }

    /// <summary>
    /// Construit une nouvelle instance d'AppInitResult pour quitter l'application.
    /// </summary>
    /// <returns>Une nouvelle instance d'AppInitResult.</returns>
    public static AppInitResult Exit()
    {
        // Exit carries no updater, so Updater stays null.
        return new AppInitResult(AppInitAction.Exit);
    }

    #endregion
}
