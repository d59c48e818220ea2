using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace GallaTor.UI.Service
{
    /// <summary>
    /// Strongly typed resource class for the service messages.
    /// </summary>
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [DebuggerNonUserCode]
    internal class CB_UI_Service
    {
        private static ResourceManager resourceMan;

        private static CultureInfo resourceCulture;

        internal CB_UI_Service()
        {
        }

        /// <summary>
        /// Cached resource manager of this class.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    var temp = new ResourceManager("GallaTor.UI.Service.CB_UI_Service", typeof(CB_UI_Service).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// Culture used for the resource lookups.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get => resourceCulture;
            set => resourceCulture = value;
        }

        /// <summary>
        /// Message used when a service is not registered.
        /// </summary>
        internal static string ServiceLocator_InternalRetrieve_ArgumentException =>
            ResourceManager.GetString("ServiceLocator_InternalRetrieve_ArgumentException", resourceCulture);
    }
}
