/*
 * Tests authorisation at two levels: a BaseUser subclass whose profiles and rights come from its
 * populate overrides, a default internal user that has none, and a PermissionSet that grants a
 * permission when any of its entries grants it. Droit is a plain IDroitAffecte whose unique id is
 * built by BaseUser.BuildUniqueId from the application code and the right code.
 */
using System;
using System.Collections.Specialized;
using GallaTor.Domain.Authorization;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Objets.Security;
using GallaTor.Tests.Hosting;
using Xunit;

namespace GallaTor.Tests.Security;

public sealed class Droit : IDroitAffecte
{
    public Droit(int app, string code) { CodeApplication = app; CodeTypeDroit = code; }
    public string TypeDroitUniqueId => BaseUser.BuildUniqueId(CodeApplication, CodeTypeDroit);
    public string CodeTypeDroit { get; }
    public int CodeApplication { get; }
    public bool Acces { get; set; }
    public bool Visualisation { get; set; }
    public bool Execution { get; set; }
    public bool Ajout { get; set; }
    public bool Modification { get; set; }
    public bool Suppression { get; set; }
}

public sealed class ComptableUser : BaseUser
{
    /// <summary>
    /// The part of the name before the backslash is read back as Domaine. Application id 3 is the
    /// user's application.
    /// </summary>
    public ComptableUser() : base("CABINET\\jdupont", "NTLM") => InternalApplicationId = 3;
    protected override bool CheckIsVelbeTro() => false;
    protected override bool CheckIsRunningHome() => false;
    protected override void OnPopulateProfils(StringCollection colProfils) => colProfils.Add("COMPTA");
    protected override void OnPopulateAutorisations(AutorisationDictionary dicAutorisations)
    {
        // Two entries share application 3 and code FACTURE, one with Acces and one with Ajout, and
        // the test expects both to be granted while Suppression stays refused. PAIE belongs to
        // application 4, not to the user's application 3, and is not granted.
        dicAutorisations.Add(new Droit(3, "FACTURE") { Acces = true });
        dicAutorisations.Add(new Droit(3, "FACTURE") { Ajout = true });
        dicAutorisations.Add(new Droit(4, "PAIE") { Acces = true });
    }
}

public class UserRightsTests
{
    [Fact]
    public void UserRightsAndRoles()
    {
        var user = new ComptableUser();

        Assert.Equal("CABINET", user.Domaine);
        Assert.True(user.IsGranted("FACTURE", TypeAutorisation.Acces));
        Assert.True(user.IsGranted("FACTURE", TypeAutorisation.Ajout));
        Assert.False(user.IsGranted("FACTURE", TypeAutorisation.Suppression));
        Assert.False(user.IsGranted("PAIE", TypeAutorisation.Acces));
        Assert.True(user.IsInRole("COMPTA"));
        Assert.False(user.IsInRole("ADMIN"));
    }

    [Fact]
    public void DefaultUserHasNoRights()
    {
        // The type is looked up by name and created by reflection, with non-public constructors
        // allowed.
        var core = (BaseUser)Activator.CreateInstance(typeof(BaseUser).Assembly.GetType("GallaTor.Objets.Security.CoreUser"), true);

        Assert.False(core.IsGranted("FACTURE", TypeAutorisation.Acces));
        Assert.False(core.IsInRole("COMPTA"));
    }

    [Fact]
    public void PermissionSetGrantsWhenOneRoleGrants()
    {
        // Two entries for resource 5 each grant a different right, so both Visualisation and
        // Modification are granted. Resource 6 and NonDefini get nothing.
        var set = new PermissionSet([
            new TestPermission { RessourceId = new RessourceId(5), RessourceCode = "PAIE", Visualisation = true },
            new TestPermission { RessourceId = new RessourceId(5), RessourceCode = "PAIE", Modification = true }]);

        Assert.True(set.IsGranted("PAIE", PermissionType.Visualisation));
        Assert.True(set.IsGranted(new RessourceId(5), PermissionType.Modification));
        Assert.False(set.IsGranted(new RessourceId(6), PermissionType.Modification));
        Assert.False(set.IsGranted("PAIE", PermissionType.NonDefini));
    }
}
