using System;

namespace GallaTor.Core;

[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false)]
public sealed class AssemblySemVerAttribute : Attribute
{
    public AssemblySemVerAttribute()
        : this(string.Empty)
    {
        /*Impossible de construire sans paramètre SemVer va être définit plus tard.*/
    }

    public AssemblySemVerAttribute(string semVer) => SemVer = semVer;

    public string SemVer { get; }
}
