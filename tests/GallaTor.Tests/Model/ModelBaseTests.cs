/*
 * Wraps a plain data object in a model with validation attributes. It checks that setting the
 * property validates it, marks the model modified, and can be undone back to the original value.
 * The setter writes through to the wrapped object between the changing and changed notifications.
 */
using System.ComponentModel.DataAnnotations;
using GallaTor.Model;
using Xunit;

namespace GallaTor.Tests.Model;

#pragma warning disable CS0618
public sealed class ClientPoco : PocoBase
{
    public string Nom { get; set; }
}

public sealed class ClientModel(ClientPoco data) : ModelBase<ClientPoco>(data, true)
{
    [Required]
    [StringLength(10)]
    public string Nom
    {
        get => InnerData.Nom;
        set { RaisePropertyChanging(nameof(Nom)); InnerData.Nom = value; RaisePropertyChanged(nameof(Nom)); }
    }
}

public class ModelBaseTests
{
    [Fact]
    public void ModelValidatesTracksAndUndoesChanges()
    {
        var model = new ClientModel(new ClientPoco { Nom = "Dupont" });

        model.Nom = "Un nom bien trop long";
        Assert.True(model.HasValidationErrors);
        // The indexer returns the error text for a property, prefixed with the property name in
        // brackets.
        Assert.StartsWith("[Nom]:", model["Nom"]);

        model.Nom = "Martin";
        Assert.False(model.HasValidationErrors);
        Assert.Equal(ModelDataStates.Modified, model.DataState);
        Assert.Equal(DBUpdateActions.Modify, model.UpdateAction);

        model.UndoChanges();
        Assert.Equal("Dupont", model.Nom);
        Assert.Equal(ModelDataStates.Unchanged, model.DataState);
    }
}
#pragma warning restore CS0618
