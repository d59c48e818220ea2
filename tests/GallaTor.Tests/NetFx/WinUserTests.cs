/*
 * Checks that a WinUser subclass, with both of its environment checks forced to false, reports the
 * Windows identity of the running process: the full account name, the account part upper-cased,
 * and a text listing of the identity's properties.
 */
using System.Security.Principal;
using GallaTor.Objets.Security;
using Xunit;

namespace GallaTor.Tests.NetFx;

public class WinUserTests
{
    /// <summary>Utilisateur d'un programme, sur le compte du processus.</summary>
    private sealed class UtilisateurPoste : WinUser
    {
        protected override bool CheckIsVelbeTro() => false;
        protected override bool CheckIsRunningHome() => false;
    }

    [Fact]
    public void LUtilisateurEstCeluiDuProcessus()
    {
        var user = new UtilisateurPoste();
        string nom = WindowsIdentity.GetCurrent().Name;

        Assert.Equal(nom, user.Name);
        Assert.Equal(nom.Substring(nom.IndexOf('\\') + 1).ToUpperInvariant(), user.NomUtilisateur);
        Assert.StartsWith("Propriétés du WindowsIdentity :", user.UserInfoText);
        Assert.Contains("Name                      " + nom, user.UserInfoText);
    }
}
