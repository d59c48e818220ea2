/*
 * A control designer whose Control property gives the designed control as a T, and the cast throws
 * if it is another type.
 */
#region Using Directives

using System.Windows.Forms.Design;

#endregion

namespace GallaTor.Winforms.Core
{
    public class GenericControlDesigner<T> : ControlDesigner
        where T : System.Windows.Forms.Control
    {
        public new T Control => (T)base.Control;
    }
}
