using System.Linq;

namespace GallaTor.Common
{
    /// <summary>
    /// Base for command-line parsing. Derived classes interpret each piece through DecodeArgument.
    /// </summary>
    public abstract class BaseLigneCommande
    {
        /// <summary>
        /// Constructeur.
        /// </summary>
        /// <param name="args">Arguments</param>
        protected BaseLigneCommande(params string[] args)
        {
            if (args == null)
            {
                // Null arguments leave the object uninitialized, and no argument is decoded.
                Initialized = false;
                return;
            }

            // An empty array also leaves Initialized false, which makes ProcessArguments return at
            // once.
            Initialized = args.Any();
            ProcessArguments(args);
        }

        /// <summary>
        /// Indique que la classe a été correctement initialisée.
        /// </summary>
        public bool Initialized { get; private set; }

        /// <summary>
        /// Gestion des arguments.
        /// </summary>
        protected void ProcessArguments(params string[] args)
        {
            if (!Initialized) return;

            var iArgIndex = 0;
            foreach (var commandBlock in args)
            {
                // Each array element is split on spaces, and all its pieces share that element's
                // index, e.g. {"a b", "c"} gives (0, a), (0, b), (1, c). Double spaces yield empty
                // pieces, and those are passed on too.
                foreach (var commandArg in commandBlock.Split(' '))
                {
                    DecodeArgument(iArgIndex, commandArg);
                }

                iArgIndex++;
            }
        }

        /// <summary>
        /// Charge la ligne de commande.
        /// </summary>
        protected abstract void DecodeArgument(int index, string argument);
    }
}
