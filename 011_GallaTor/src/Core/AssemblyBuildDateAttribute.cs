using System;

namespace GallaTor.Core;

/// <summary>
/// Allows a developer to save the build date and time into an assembly. This way, DateTime.Now can be used in the final result.
/// The build date and time will have to be entered from the programmer. The <see cref="BuildDate"/> property will convert the string
/// to a valid DateTime value
/// </summary>
/// <remarks>
/// <para>Build within Visual Studio: How do I enter the value in the .AssemblyInfo.cs file automatically?</para>
/// <para>
/// VS .NET doesn't allow you to do this natively within the IDE, but there's a simple way to work around it. You can create a AssemblyInfo.cs.template file.
/// <br/>
/// This template file can have upper and lower-case variables in between dollar signs.
/// Use the following strings (case sensitive):
/// <br/>
/// $WCREV$ :Current working copy revision
/// <br/>
/// $WCURL$ :URL of trunk
/// <br/>
/// $WCNOW$ :Current system time
/// <br/>
/// $WCRANGE$ :revision range found in the working copy
/// <br/>
/// $ym$ :Current UTC time
/// <br/>
/// </para>
/// <para>
/// An example, for an AssemblyInfo.template file:
/// <br/>
/// [assembly: <see cref="GallaTor.Core.AssemblyBuildDateAttribute"/><b>("$ym$")</b>]
/// <br/>
/// [assembly: <see cref="GallaTor.Core.AssemblySemVerAttribute"/><b>("3.1.1.$WCREV$")</b>]
/// <br/>
/// </para>
/// <para>
/// You also need to go to Project Settings -> Pre-Build and put in the following command line:
/// <br/>
/// SubWCRev.exe $(SOLUTIONDIR) $(SOLUTIONDIR)AssemblyInfo.cs.template $(PROJECTDIR)Properties\AssemblyInfo.cs
/// <br/>
/// This will copy your template file to the assemblyInfo.cs that is currently used in your build and replace the correct pieces for you.
/// </para>
/// </remarks>
[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false)]
public sealed class AssemblyBuildDateAttribute : Attribute
{
    #region Private fields
    private readonly string _buildDateTime;
    #endregion

    #region CONSTRUCTORS

    /// <summary>
    /// Constructor for the AssemblyBuildDate class.
    /// An empty string will be passed to the constructor that takes a string
    /// as a parameter.
    /// </summary>
    public AssemblyBuildDateAttribute()
        : this(string.Empty)
    {
    }

    /// <summary>
    /// Constructor for the AssemblyBuildDateAttribute class.
    /// </summary>
    /// <param name="buildDateTime">
    /// A string has to be entered, representing the build date and time
    /// in the format YYYYMMDDHHMMSS, e.g. "20060426143722" for 26/04/2006 2:37:22pm
    /// that will be converted by this attribute into a valid DateTime string.
    /// </param>
    public AssemblyBuildDateAttribute(string buildDateTime)
    {
        _buildDateTime = buildDateTime;
    }

    #endregion

    #region PUBLIC PROPERTIES

    /// <summary>
    /// The build date and time, as parsed from the string built by the Visual Studio .NET IDE.
    /// </summary>
    public DateTime BuildDate
    {
        get
        {
            // if there is no build date, return the earliest date that DateTime supports.
            if (string.IsNullOrEmpty(_buildDateTime))
            {
                return DateTime.MinValue;
            }

            if (!int.TryParse(_buildDateTime.AsSpan(0, 4), out int iYear))
            {
                iYear = 0;
            }

            if (!int.TryParse(_buildDateTime.AsSpan(4, 2), out int iMonth))
            {
                iMonth = 0;
            }

            if (!int.TryParse(_buildDateTime.AsSpan(6, 2), out int iDay))
            {
                iDay = 0;
            }

            if (!int.TryParse(_buildDateTime.AsSpan(8, 2), out int iHour))
            {
                iHour = 0;
            }

            if (!int.TryParse(_buildDateTime.AsSpan(10, 2), out int iMin))
            {
                iMin = 0;
            }

            if (!int.TryParse(_buildDateTime.AsSpan(12, 2), out int iSec))
            {
                iSec = 0;
            }

            try
            {
                return new DateTime(iYear, iMonth, iDay, iHour, iMin, iSec);
            }
            catch (ArgumentOutOfRangeException)
            {
                // throw a special(not user-friendly) exception.
                throw new InvalidOperationException("BuildDateTime string '" + _buildDateTime + "' can't be converted into a valid DateTime.");
            }
        }
    }

    #endregion
}
