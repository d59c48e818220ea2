using System.Collections.Generic;

namespace GallaTor.TimeDateHelpers {
    /// <summary>
    ///     Représente une collection d'années.
    /// </summary>
    public class ReadOnlyAnneeCollection : System.Collections.ObjectModel.ReadOnlyCollection<Annee> {
        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlyAnneeCollection"/> class.
        /// </summary>
        public ReadOnlyAnneeCollection() : base(new List<Annee>()) { }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlyAnneeCollection"/> class.
        /// </summary>
        /// <param name="list">
        ///     The list of elements that the new read-only collection wraps.
        /// </param>
        public ReadOnlyAnneeCollection(IList<Annee> list) : base(list) { }
    }
}
