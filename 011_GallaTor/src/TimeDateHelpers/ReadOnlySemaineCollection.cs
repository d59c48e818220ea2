using System.Collections.Generic;

namespace GallaTor.TimeDateHelpers {
    /// <summary>
    ///     Représente une collection de semaines.
    /// </summary>
    public class ReadOnlySemaineCollection : System.Collections.ObjectModel.ReadOnlyCollection<Semaine> {
        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlySemaineCollection"/> class.
        /// </summary>
        public ReadOnlySemaineCollection() : base(new List<Semaine>()) { }

        /// <summary>
        ///     Initializes a new instance of the <see cref="ReadOnlySemaineCollection"/> class.
        /// </summary>
        /// <param name="list">
        ///     The list of elements that the new read-only collection wraps.
        /// </param>
        public ReadOnlySemaineCollection(IList<Semaine> list) : base(list) { }
    }
}
