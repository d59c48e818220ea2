using System.Windows.Forms;

namespace GallaTor.Winforms.Core
{
    /// <summary>
    /// Fenêtre qui s'affiche à une position initiale donnée (voir <see cref="InitialFormPosition"/>).
    /// </summary>
    public interface IShowWinform
    {
        bool ShowFormAllowed { get; }

        void Show(InitialFormPosition eInitPos);

        void Show(InitialFormPosition eInitPos, IWin32Window owner);

        DialogResult ShowDialog(InitialFormPosition eInitPos);

        DialogResult ShowDialog(InitialFormPosition eInitPos, IWin32Window owner);
    }
}
