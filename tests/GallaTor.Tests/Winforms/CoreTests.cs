/*
 * Tests the Winforms base types as a program would use them. A model's requests are relayed
 * through a user control to its hosting form, and a component raises its own requests to its host.
 * Rights are read from the current thread principal, UserMessage runs through the Windows message
 * box, and the user information component shows the user. AvecUtilisateur swaps the thread
 * principal for the length of one call, so each right check depends on which principal is in place
 * at that moment.
 */
using System.Security.Principal;
using System.Threading;
using System.Windows.Forms;
using GallaTor.Objets.Security;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;
using Xunit;

namespace GallaTor.Tests.Winforms;

[Collection("Fenêtres")]
public class CoreTests
{
    /// <summary>Utilisateur d'un programme, qui a le droit "FACT" en visualisation.</summary>
    internal sealed class Utilisateur : WinUser
    {
        /// <summary>
        /// The user's only right. Acces and Visualisation are on and the other flags default to
        /// false, which is what makes the Suppression check fail.
        /// </summary>
        private sealed class Droit : IDroitAffecte
        {
            public string TypeDroitUniqueId => BaseUser.BuildUniqueId(0, "FACT");
            public string CodeTypeDroit => "FACT";
            public int CodeApplication => 0;
            public bool Acces { get; set; } = true;
            public bool Visualisation { get; set; } = true;
            public bool Execution { get; set; }
            public bool Ajout { get; set; }
            public bool Modification { get; set; }
            public bool Suppression { get; set; }
        }

        protected override bool CheckIsVelbeTro() => false;
        protected override bool CheckIsRunningHome() => false;
        protected override void OnPopulateAutorisations(AutorisationDictionary dic) => dic.Add(new Droit());
    }

    /// <summary>Modèle d'écran d'un programme, qui demande à son interface.</summary>
    private sealed class Modele : NetFxUIModel
    {
        public void Charger(ChoosePrinterEventArgs imprimante)
        {
            // The hourglass request comes first and the default-cursor request last. The test's
            // default-cursor handler records whether the wait cursor was already set, which proves
            // this order.
            CursorSetHourglass();
            StatusSetInfo(1, "Chargement");
            ProgressBarInitialize(10);
            ProgressBarSetValue(4);
            OnUIChoosePrinterUI(imprimante);
            CursorSetDefaut();
        }
    }

    /// <summary>Écran d'un programme branché sur son modèle.</summary>
    private sealed class Ecran : BaseUserControl
    {
        /// <summary>
        /// Subscribing to the model here is what lets the test's ParentRequire handlers on this
        /// control receive the model's requests.
        /// </summary>
        public Ecran(Modele modele) { ConnectBaseFormEvents(modele); }
    }

    /// <summary>Composant d'un programme.</summary>
    private sealed class Traitement : BaseComponent
    {
        public void Executer()
        {
            ParentCursorSetHourglass();
            ParentStatusSetInfo(2, "Calcul");
            ParentProgressBarInitialize(5);
            ParentCursorSetDefaut();
        }
    }

    /// <summary>
    /// Restores the previous principal in finally, so a failing check doesn't leave the test user
    /// on the thread for later tests.
    /// </summary>
    private static T AvecUtilisateur<T>(IPrincipal principal, Func<T> action)
    {
        var avant = Thread.CurrentPrincipal;
        Thread.CurrentPrincipal = principal;
        try { return action(); }
        finally { Thread.CurrentPrincipal = avant; }
    }

    [Fact]
    public void LEcranRelaieLesDemandesDuModeleALaFenetreEtLitLesDroitsDeLUtilisateur()
    {
        var modele = new Modele();
        var ecran = new Ecran(modele);
        var imprimante = new ChoosePrinterEventArgs();
        var recu = new List<string>();
        var form = Hote.Afficher(ecran);
        // This handler records nothing. It only sets the wait cursor that the default-cursor
        // handler checks afterwards.
        ecran.ParentRequireCursorSetHourglass += (s, e) => form.Cursor = Cursors.WaitCursor;
        ecran.ParentRequireCursorSetDefaut += (s, e) => recu.Add("curseur " + (form.Cursor == Cursors.WaitCursor));
        ecran.ParentRequireStatusSetInfo += (s, e) => recu.Add(e.IconIndex + " " + e.Message);
        ecran.ParentRequireProgressBarInitialize += (s, e) => recu.Add("max " + e.Maximum);
        ecran.ParentRequireProgressBarSetValue += (s, e) => recu.Add("valeur " + e.Valeur);
        ecran.ParentRequireChoosePrinterUI += (s, e) => recu.Add("imprimante " + (e == imprimante));

        modele.Charger(imprimante);
        var droits = AvecUtilisateur(new Utilisateur(), () =>
            (ecran.IsGranted("FACT", TypeAutorisation.Visualisation), ecran.IsGranted("FACT", TypeAutorisation.Suppression)));
        form.Close();

        Assert.Equal(new[] { "1 Chargement", "max 10", "valeur 4", "imprimante True", "curseur True" }, recu);
        Assert.Equal((true, false), droits);
        // A GenericPrincipal with no roles gets no right at all, not even Acces.
        Assert.False(AvecUtilisateur(new GenericPrincipal(new GenericIdentity("x"), null), () => ecran.IsGranted("FACT", TypeAutorisation.Acces)));
    }

    [Fact]
    public void LeComposantRelaieSesDemandesAuProgrammeQuiLHeberge()
    {
        var traitement = new Traitement();
        var recu = new List<string>();
        traitement.ParentRequireCursorSetHourglass += (s, e) => recu.Add("sablier");
        traitement.ParentRequireStatusSetInfo += (s, e) => recu.Add(e.IconIndex + " " + e.Message);
        traitement.ParentRequireProgressBarInitialize += (s, e) => recu.Add("max " + e.Maximum);
        traitement.ParentRequireCursorSetDefaut += (s, e) => recu.Add("défaut");

        traitement.Executer();

        Assert.Equal(new[] { "sablier", "2 Calcul", "max 5", "défaut" }, recu);
        Assert.True(AvecUtilisateur(new Utilisateur(), () => traitement.IsGranted("FACT", TypeAutorisation.Acces)));
        // Outside AvecUtilisateur the thread principal is not the test user, so the same check is
        // refused.
        Assert.False(traitement.IsGranted("FACT", TypeAutorisation.Acces));
    }

    [Fact]
    public void LesMessagesEtQuestionsPassentParLaBoiteDeMessageWindows()
    {
        var boite = new WinformMessageBox(false);
        UserMessage.Initialize(boite, boite, boite, boite, boite);
        try
        {
            // The click is armed before the call because the modal box blocks until it is
            // answered. The timer then ticks from the box's own message loop.
            Hote.Repondre(DialogResult.OK);
            UserMessage.MessageInformation("Export", "Fichier {0} écrit", "a.csv");
            Hote.Repondre(DialogResult.No);
            var reponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Export", "Ouvrir le fichier ?");

            Assert.Equal(UserMessageResponse.No, reponse);
        }
        finally
        {
            // Puts every slot back to null so the Windows box doesn't stay in place for later
            // tests that use UserMessage.
            UserMessage.Initialize(null, null, null, null, null);
        }
    }

    [Fact]
    public void LInformationUtilisateurDonneLeNomOuNonIdentifie()
    {
        var info = new UserInformationComponent();
        var user = new Utilisateur();

        Assert.Equal(user.ApplicationUserName, AvecUtilisateur(user, () => info.UserName));
        Assert.NotNull(AvecUtilisateur(user, () => info.UserIcon));
        // Without the test user, the name is a fixed text with a leading space, and an icon is
        // still supplied.
        Assert.Equal(" Non identifié", info.UserName);
        Assert.NotNull(info.UserIcon);
    }
}
