// Stand-in: the generic Enum.GetName<TEnum> of .NET 5+, which net48 and Mono lack (C# 14 static extension member).
namespace System;

public static class EnumExtensions
{
    extension(Enum)
    {
        public static string GetName<TEnum>(TEnum value) where TEnum : struct, Enum => Enum.GetName(typeof(TEnum), value);
    }
}
