/*
 * Contract for reporting library and database versions and updating the database, with
 * user-interface events inherited. It exposes versions with display labels, whether an update is
 * needed or can run, and UpdateDatabase with its bTestOnly flag. CheckModules runs a module check
 * that SupportsModuleCheck reports, with texts for success and error.
 */
using System;
using GallaTor.UI.Core;

namespace GallaTor.Data
{
    public interface IDatabaseUpgrader : IUserInterfaceEvents
    {
        //Informations
        string DatabaseUniqueID { get; }
        int CurrentLibraryVersion { get; }
        string LibelleCurrentLibraryVersion { get; }
        DBVersion CurrentDatabaseVersion { get; }
        string LibelleCurrentDatabaseVersion { get; }
        bool NeedUpdate { get; }
        string Action { get; }
        bool CanRunUpdate { get; }
        string LibelleNeighborDbRequirements { get; }
        string Libelle { get; }

        //Actions
        bool UpdateDatabase(bool bTestOnly);

        //Properties
        string ModuleCheckOkText { get; }
        string ModuleCheckErrorText { get; }
        bool SupportsModuleCheck { get; }

        //Methodes
        bool CheckModules();
    }
}
