/*
 * Reports whether a known test framework or test platform assembly is loaded in the current
 * AppDomain by matching the start of each loaded assembly's full name; the scan is redone on every
 * read of IsInUnitTest.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Core;

[ExcludeFromCodeCoverage]
public static class UnitTestDetector
{
    private const string MSTEST = "Microsoft.VisualStudio.TestPlatform.TestFramework";
    private const string XUNIT = "xunit.runner.visualstudio";
    private const string MTP = "Microsoft.Testing.Platform";

    public static bool IsInUnitTest
    {
        get
        {
            System.Reflection.Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();

            foreach (System.Reflection.Assembly assembly in assemblies)
            {
                string? assemblyName = assembly.FullName;

                if (assemblyName is not null)
                {
                    // Ordinal, case-sensitive prefix match; the first matching assembly ends the
                    // scan with true, and no match gives false.
                    if (assemblyName.StartsWith(MSTEST, StringComparison.Ordinal))
                    {
                        return true;
                    }
                    else if (assemblyName.StartsWith(XUNIT, StringComparison.Ordinal))
                    {
                        return true;
                    }
                    else if (assemblyName.StartsWith(MTP, StringComparison.Ordinal))
                    {
                        return true;
                    }
                }
            }

            return false;
        }
    }
}
