/*
 * Tests for WPF view-model helpers: a typed relay command, menu items, a labeled combo box and a
 * window banner. Most tests collect the names from `PropertyChanged`. This checks which
 * notifications fire, in what order, and that assigning an unchanged value raises nothing.
 */
using System.Collections.Generic;
using GallaTor.UI.Wpf.ViewModel;
using GallaTor.UI.Wpf.ViewModel.Framework;
using Lordaren.Progs.GestIpg.ViewModels;
using Xunit;

namespace GallaTor.Wpf.Tests.ViewModel
{
    public class ViewModelTests
    {
        [Fact]
        public void RelayCommandRunsWithItsTypedParameterWhenAllowed()
        {
            int recu = 0;
            // The predicate refuses -1 and allows 2, and executing with 2 stores 2 in `recu`.
            var commande = new RelayCommand<int>(n => recu = n, n => n > 0);

            Assert.False(commande.CanExecute(-1));
            Assert.True(commande.CanExecute(2));
            commande.Execute(2);

            Assert.Equal(2, recu);
        }

        [Fact]
        public void MenuItemsRunTheirCommandUnderATopLevelEntry()
        {
            bool ouvert = false;
            var fichier = new TopLevelMenuItemViewModel("Fichier");
            var ouvrir = new MenuItemViewModel("Ouvrir", new RelayCommand<object>(_ => ouvert = true), null, false, "Ctrl+O");
            fichier.MenuItems.Add(ouvrir);
            var changes = new List<string>();
            ouvrir.PropertyChanged += (s, e) => changes.Add(e.PropertyName);

            // The command is reached through the top-level entry's list, so this runs the same
            // command added with `ouvrir`.
            fichier.MenuItems[0].Commande.Execute(null);
            ouvrir.IsEnabled = false;
            // The second assignment repeats the same value, so only one `IsEnabled` notification
            // is expected.
            ouvrir.IsEnabled = false;

            Assert.True(ouvert);
            Assert.True(fichier.IsTopLevel);
            Assert.False(ouvrir.IsTopLevel);
            Assert.Equal(new[] { nameof(MenuItemViewModel.IsEnabled) }, changes);
        }

        [Fact]
        public void LabeledComboIsEnabledOnlyWithAChoiceAndWhenSwitchedOn()
        {
            // A list with a single item counts as no choice, so this combo stays disabled, just
            // like one built without items.
            var uneValeur = new LabeledComboBoxViewModel(new[] { "A" });
            var combo = new LabeledComboBoxViewModel(new[] { "A", "B" });
            var changes = new List<string>();
            combo.PropertyChanged += (s, e) => changes.Add(e.PropertyName);

            Assert.False(uneValeur.IsEnabled);
            Assert.False(new LabeledComboBoxViewModel().IsEnabled);
            Assert.True(combo.IsEnabled);

            combo.ListEnabled = false;
            Assert.False(combo.IsEnabled);
            // Turning `ListEnabled` off announces `ListEnabled` first and then the dependent
            // `IsEnabled`, in that order.
            Assert.Equal(new[] { nameof(combo.ListEnabled), nameof(combo.IsEnabled) }, changes);
        }

        [Fact]
        public void BannerAnnouncesOnlyRealChanges()
        {
            var banniere = new WindowBannerViewModel();
            var changes = new List<string>();
            banniere.PropertyChanged += (s, e) => changes.Add(e.PropertyName);

            banniere.Titre = "Clients";
            banniere.Titre = "Clients";
            banniere.Show = false;
            // Neither the repeated title nor this brush assignment may appear in the collected
            // names.
            banniere.LineBrush = System.Windows.Media.Brushes.Black;

            Assert.Equal(new[] { nameof(banniere.Titre), nameof(banniere.Show) }, changes);
        }
    }
}
