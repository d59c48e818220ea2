using System.Collections.Generic;

namespace GallaTor.TimeDateHelpers {
    /// <summary>
    ///     Représente une collection de jours.
    /// </summary>
    public class ReadOnlyJourCollection : System.Collections.ObjectModel.ReadOnlyCollection<Jour> {
        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlyJourCollection"/> class.
        /// </summary>
        public ReadOnlyJourCollection() : base(new List<Jour>()) { }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlyJourCollection"/> class.
        /// </summary>
        /// <param name="list">
        ///     The list of elements that the new read-only collection wraps.
        /// </param>
        public ReadOnlyJourCollection(IList<Jour> list) : base(list) { }
    }
}
