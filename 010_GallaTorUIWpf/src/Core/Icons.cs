using System;
using System.Windows.Media;
using GallaTor.Exceptions;

namespace GallaTor.UI.Wpf.Core
{
    /// <summary>
    ///     Singleton permettant de gérer les icônes l'application sous forme de seul singleton
    /// </summary>
    public sealed class Icons
    {
        /// <summary>
        ///     Dictionnaire associant l'index de l'icône avec l'image
        /// </summary>
        private System.Collections.Generic.Dictionary<IconsEnum, ImageSource> _dic;

        /// <summary>
        ///     Objet unique permettant de gérer les verous (lock) sur cette classe et ses méthodes/mebres
        /// </summary>
        private static readonly object _mylock = new object();

        /// <summary>
        ///     Instance unique de cette classe
        /// </summary>
        private static Icons _instance;

        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="Icons" />
        /// </summary>
        private Icons()
        {
            // The table is empty until FillIcons runs; NewInstance always fills it before handing
            // out the instance.
            _dic = new System.Collections.Generic.Dictionary<IconsEnum, ImageSource>();
        }

        /// <summary>
        ///     Remplir le dictionnaire avec les images
        /// </summary>
        private void FillIcons()
        {
            // Nettoyer le dictionnaire
            _dic = new System.Collections.Generic.Dictionary<IconsEnum, ImageSource>();

            // Tout ajouter
            AddIcon(IconsEnum.DangerJaune, "DangerJaune.ico");
            AddIcon(IconsEnum.DangerRouge, "DangerRouge.ico");
            AddIcon(IconsEnum.Sablier, "Sablier.ico");
            AddIcon(IconsEnum.Loupe, "Loupe.ico");
            AddIcon(IconsEnum.Ok, "Ok.ico");
            AddIcon(IconsEnum.Cancel, "Undo.ico");
            AddIcon(IconsEnum.Imprime, "Imprime.ico");
            AddIcon(IconsEnum.Processing, "Processing.ico");
            AddIcon(IconsEnum.Ajout, "Ajout.ico");
            AddIcon(IconsEnum.CroixRouge, "CroixRouge.ico");
            AddIcon(IconsEnum.Disquette, "Disquette.ico");
            AddIcon(IconsEnum.Cadenas, "Cadenas.ico");
            AddIcon(IconsEnum.Information, "Information.ico");
            AddIcon(IconsEnum.Import, "Import.ico");
            AddIcon(IconsEnum.Ouvrir, "Ouvrir.ico");
            AddIcon(IconsEnum.Actualiser, "Actualiser.ico");
        }

        /// <summary>
        ///     Charger une image et la mettre dans le dictionnaire
        /// </summary>
        /// <param name="key">Clé à associer à l'image</param>
        /// <param name="filename">nom du fichier contenant l'image</param>
        private void AddIcon(IconsEnum key, string filename)
        {
            // Ouvrir
            ImageSource      source = null;
            var    bitmapImage  = new System.Windows.Media.Imaging.BitmapImage();
            bitmapImage.BeginInit();
            // Pack URI pointing to a resource inside the GallaTor.Wpf assembly; a missing file
            // makes EndInit throw.
            bitmapImage.UriSource = new Uri(@"pack://application:,,,/GallaTor.Wpf;component/GallaTor/UI/Wpf/Core/Icons_Files/" + filename);
            bitmapImage.EndInit();
            source = bitmapImage;

            // Mettre cete image
            _dic.Add(key, source);
        }

        /// <summary>
        ///     Donner une source d'image en fonction d'un id
        /// </summary>
        /// <param name="key">Id à rechercher</param>
        /// <returns>valeur trouvée</returns>
        public ImageSource GetImageSource(IconsEnum key)
        {
            if (_dic == null) return null;
            // Unknown keys, including NonDefini, give null rather than throwing.
            return !_dic.ContainsKey(key) ? null : _dic[key];
        }

        /// <summary>
        ///     Donner l'instance unique de cette classe
        /// </summary>
        /// <returns>Instance de la classe</returns>
        public static Icons NewInstance()
        {
            // Utilisatino d'un verrou pour s'assurer de renifier le thread fautif qui voudrait prendre la main
            // Constitue un point d'arrêt acceptable, il vaut mieux ralentir qu'avoir un plantage
            // dû à un acces simultané
            lock (_mylock)
            {
                // Creation and filling happen inside the lock, so concurrent first callers build
                // the table once and none sees it half filled; despite its name, NewInstance
                // always returns the same instance.
                if (_instance == null)
                {
                    _instance = new Icons();
                    _instance.FillIcons();
                }

                return _instance;
            }
        }
    }
}
