using System;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Argument d'un événement de changement d'état de mise-à-jour
    /// </summary>
    /// <threadsafety static="false" instance="false" />
    public sealed class UpdateStateChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Compte-rendu à l'utilisateur
        /// </summary>
        /// <param name="eOldState">Ancien état de mise-à-jour</param>
        /// <param name="eNewState">Nouvel état de mise-à-jour</param>
        public UpdateStateChangedEventArgs(UpdateState eOldState, UpdateState eNewState)
        {
            // Both states are stored as given, with no check that they differ.
            this.OldState = eOldState;
            this.NewState = eNewState;
        }

        /// <summary>
        /// Ancien état de mise-à-jour
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public UpdateState OldState { get; private set; }

        /// <summary>
        /// Nouvel état de mise-à-jour
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public UpdateState NewState { get; private set; }
    }
}
