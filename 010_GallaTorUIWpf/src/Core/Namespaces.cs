// Namespaces that files of this part name in a using and that hold no type of this assembly.
namespace GallaTor.Exceptions { }
