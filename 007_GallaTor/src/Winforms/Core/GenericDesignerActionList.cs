/*
 * A designer action list built over a component of type T, whose Component property returns it
 * cast to T rather than IComponent.
 */
#region Using Directives

using System.ComponentModel;
using System.ComponentModel.Design;

#endregion Using Directives

namespace GallaTor.Winforms.Core
{
    public class GenericDesignerActionList<T> : DesignerActionList
        where T : IComponent
    {
        public GenericDesignerActionList(T component)
            : base(component)
        {
        }

        public new T Component => (T)base.Component;
    }
}
