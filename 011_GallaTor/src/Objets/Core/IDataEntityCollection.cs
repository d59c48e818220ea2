using System.Data;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Entity collection that fills from an ADO.NET DataTable and raises processing and
    /// query-execution events.
    /// </summary>
    public interface IDataEntityCollection : IEntityCollection,
                                             GallaTor.Data.IDataProcesssingEvents,
                                             GallaTor.Data.IDataQueryExecEvents
    {
        /// <summary>
        /// Remplit (recharge) la collection des données provenant d'une source de données générique ADO.NET
        /// </summary>
        /// <param name="bClearCollectionBefore">Retourne vide les précédentes valeurs</param>
        /// <param name="dTable">La liste des données contenues dans un tableau de type DataTable</param>
        void Fill(bool bClearCollectionBefore, DataTable dTable);

        /// <summary>
        /// Recharge toutes les données et les éléments de la liste depuis la source de données. Entraine la perte des données non enregistrées
        /// </summary>
        new bool ReloadAll();

        /// <summary>
        /// *** 2.7.0 / backcompatibility
        /// </summary>
        int FindObjectIndexByDatabasePrimaryKey(object primaryKey);
    }
}
