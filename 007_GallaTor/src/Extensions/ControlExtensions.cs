/*
 * Walks a control and its chain of parents, reading each one's non-public DesignMode property by
 * reflection, and returns true if any of them reports design mode.
 */
#region Using Directives

using System.Reflection;
using System.Windows.Forms;

#endregion Using Directives

namespace GallaTor.Extensions
{
    internal static class ControlExtensions
    {
        // - Méthodes publiques -
        public static bool ResolveDesignMode(this Control ctrl)
        {
            PropertyInfo dmProperty = ctrl.GetType().GetProperty("DesignMode", BindingFlags.NonPublic | BindingFlags.Instance);
            var dm = (bool)dmProperty.GetValue(ctrl, null);

            if (ctrl.Parent != null)
            {
                // The compound OR still calls the parent, so the whole chain is walked even after
                // a true is found.
                dm |= ResolveDesignMode(ctrl.Parent);
            }

            return dm;
        } // ResolveDesignMode
    } // ControlExtensions
} // Extensions
