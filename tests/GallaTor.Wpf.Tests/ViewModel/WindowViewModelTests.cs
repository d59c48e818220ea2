/*
 * Tests for how a window view model relays status reports from an attached control view model.
 * `ListeVM` raises progress start, progress value, status info and reset events. The window shows
 * them in its `Status` and asks for `DoEvents` when the status info requests it. It ignores
 * progress outside the visible range, attaches a control only once, stops listening after
 * detaching, and asks to be closed through `CloseCommand`.
 */
using System;
using GallaTor.UI.Core;
using GallaTor.UI.Wpf.Core;
using GallaTor.UI.Wpf.ViewModel;
using Xunit;

namespace GallaTor.Wpf.Tests.ViewModel
{
    public class WindowViewModelTests
    {
        private sealed class FenetreVM : WindowViewModel
        {
            public FenetreVM() : base(null, "Clients", null) { }
        }

        private sealed class ListeVM : UserControlViewModel
        {
            public void Charger(int lignes, bool doEvents)
            {
                OnUIProgressBarInitialize(new ProgressBarInitializeEventArgs(lignes));
                // Counts from 1 to `lignes`, so the last value equals the maximum set just before.
                for (int i = 1; i <= lignes; i++) OnUIProgressBarSetValue(new ProgressBarSetValueEventArgs(i));
                // For 3 rows the format " {0} lignes " gives " 3 lignes ", and the window shows "3
                // lignes" without the outer spaces.
                OnUIStatusSetInfo(new WpfStatusSetInfoEventArgs(IconsEnum.NonDefini, " {0} lignes ", doEvents, lignes));
            }

            public void Avancer(int valeur) => OnUIProgressBarSetValue(new ProgressBarSetValueEventArgs(valeur));

            public void Terminer() => OnUIResetAllStatusInfo(EventArgs.Empty);
        }

        [Fact]
        public void AttachedControlReportsToTheWindowStatusBarAndAsksForDoEvents()
        {
            var fenetre = new FenetreVM();
            var liste = new ListeVM();
            int doEvents = 0;
            fenetre.RequestDoEvents += (s, e) => doEvents++;
            fenetre.AttachViewModel(liste);

            liste.Charger(3, false);
            Assert.Equal("3 lignes", fenetre.Status.Message);
            Assert.True(fenetre.Status.ProgressShow);
            Assert.Equal(3, fenetre.Status.ProgressMax);
            Assert.Equal(3, fenetre.Status.ProgressValue);
            // This load passed false, so no `DoEvents` request is raised.
            Assert.Equal(0, doEvents);

            liste.Charger(2, true);
            Assert.Equal(1, doEvents);

            liste.Terminer();
            Assert.Equal(string.Empty, fenetre.Status.Message);
            Assert.False(fenetre.Status.ProgressShow);
            // A reset clears the message, hides the progress bar and sets the maximum back to 100.
            Assert.Equal(100, fenetre.Status.ProgressMax);
        }

        [Fact]
        public void ProgressIsIgnoredAboveTheMaximumOrWhenHidden()
        {
            var fenetre = new FenetreVM();
            var liste = new ListeVM();
            fenetre.AttachViewModel(liste);

            liste.Avancer(5);
            // No progress has been started yet, so the bar is hidden and the value 5 is ignored.
            Assert.Equal(0, fenetre.Status.ProgressValue);

            liste.Charger(2, false);
            liste.Avancer(60);
            // With a maximum of 2, the value 60 is ignored and the last valid value of 2 stays.
            Assert.Equal(2, fenetre.Status.ProgressValue);
        }

        [Fact]
        public void AControlIsAttachedOnceAndNoLongerHeardOnceDetached()
        {
            var fenetre = new FenetreVM();
            var liste = new ListeVM();
            int changements = 0;
            fenetre.PropertyChanged += (s, e) => { if (e.PropertyName == "Status") changements++; };
            fenetre.AttachViewModel(liste);
            fenetre.AttachViewModel(liste);

            liste.Terminer();
            // A single reset raises two `Status` notifications. If the second attach had
            // subscribed again, the count would be higher.
            Assert.Equal(2, changements);

            fenetre.DetachAllViewModel();
            // Detaching twice must not fail. After it, a new load changes neither the count nor
            // the message that the reset left empty.
            fenetre.DetachAllViewModel();
            liste.Charger(4, true);
            Assert.Equal(2, changements);
            Assert.Equal(string.Empty, fenetre.Status.Message);
        }

        [Fact]
        public void CloseCommandAsksTheWindowToClose()
        {
            var fenetre = new FenetreVM();
            bool fermee = false;
            fenetre.RequestClose += (s, e) => fermee = true;

            // The close command can run without a parameter and raises `RequestClose`.
            Assert.True(fenetre.CloseCommand.CanExecute(null));
            fenetre.CloseCommand.Execute(null);

            Assert.True(fermee);
        }
    }
}
