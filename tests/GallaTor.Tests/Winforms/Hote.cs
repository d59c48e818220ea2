using System.Windows.Forms;

namespace GallaTor.Tests.Winforms;

/// <summary>Fenêtre de test qui héberge un contrôle comme la fenêtre d'un programme.
/// Les classes de test qui ouvrent des fenêtres sont dans la collection « Fenêtres » : une seule à la fois.</summary>
internal static class Hote
{
    public static Form Afficher(params Control[] controles)
    {
        var form = new Form { Width = 400, Height = 300 };
        foreach (var c in controles)
            form.Controls.Add(c);
        form.Show();
        Application.DoEvents();
        return form;
    }

    /// <summary>Clique, dès qu'elle s'ouvre, le bouton de la boîte modale qui rend <paramref name="reponse"/> (par son texte dans la boîte de message de Mono).</summary>
    public static void Repondre(DialogResult reponse)
    {
        var timer = new System.Windows.Forms.Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            foreach (Form f in Application.OpenForms)
                foreach (Control c in f.Controls)
                    if (c is Button b && (b.DialogResult == reponse || b.Text.Replace("&", "") == reponse.ToString()))
                    {
                        timer.Dispose();
                        b.PerformClick();
                        return;
                    }
        };
        timer.Start();
    }

    /// <summary>Dès qu'il s'ouvre, remplit le dialogue de fichier ou de dossier avec <paramref name="chemin"/> et le valide.</summary>
    public static void Choisir(string chemin)
    {
        var timer = new System.Windows.Forms.Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            foreach (Form f in Application.OpenForms)
                if (f.AcceptButton is Button ok)
                {
                    timer.Dispose();
                    foreach (Control c in f.Controls)
                        if (c is ComboBox cb && cb.DropDownStyle != ComboBoxStyle.DropDownList)
                            cb.Text = chemin;
                    ok.PerformClick();
                    return;
                }
        };
        timer.Start();
    }

    /// <summary>Premier contrôle de type <typeparamref name="T"/> sous <paramref name="racine"/>.</summary>
    public static T Trouver<T>(Control racine) where T : Control
    {
        foreach (Control c in racine.Controls)
        {
            if (c is T t) return t;
            var sous = Trouver<T>(c);
            if (sous != null) return sous;
        }
        return null;
    }
}
