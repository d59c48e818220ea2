using System;

namespace GallaTor.Mapping
{
    /// <summary>
    /// Process de stockage des profils de mapping
    /// </summary>
    public interface IMappingStore
    {
        int NombreMappings { get; }

        void RegisterProfile<T>() where T : IMappingProfile;
        void RegisterProfile(Type profileType);
    }
}
