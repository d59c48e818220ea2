// Namespaces that files of 011 name in a using directive but in which no file of the tree defines a type.
// Declaring them lets those using directives compile; nothing is added to them.
namespace GallaTor.Collections.Generic { }
namespace GallaTor.DesignByContract { }
namespace GallaTor.Diagnostics { }
namespace GallaTor.Exceptions { }
namespace GallaTor.Objets.Core.Exceptions { }
namespace GallaTor.Objets.Exceptions { }
namespace GallaTor.Objets.Resources { }
namespace GallaTor.Objets.Services.Portail.Metier { }
namespace GallaTor.Startup { }
