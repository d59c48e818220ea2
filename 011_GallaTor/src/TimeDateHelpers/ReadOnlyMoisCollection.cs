using System.Collections.Generic;

namespace GallaTor.TimeDateHelpers {
    /// <summary>
    ///     Représente une collection de mois.
    /// </summary>
    public class ReadOnlyMoisCollection : System.Collections.ObjectModel.ReadOnlyCollection<Mois> {
        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlyMoisCollection"/> class.
        /// </summary>
        public ReadOnlyMoisCollection() : base(new List<Mois>()) { }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlyMoisCollection"/> class.
        /// </summary>
        /// <param name="list">
        ///     The list of elements that the new read-only collection wraps.
        /// </param>
        public ReadOnlyMoisCollection(IList<Mois> list) : base(list) { }
    }
}
