using Xunit;

// Windows Forms de Mono (pilote X11) ne supporte pas des fenêtres créées sur plusieurs threads à la fois :
// les tests de l'assemblage s'exécutent l'un après l'autre.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
