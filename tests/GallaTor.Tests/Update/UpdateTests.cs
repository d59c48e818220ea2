/*
 * Tests the update check against two temporary folders. The published folder holds a newer a.dll,
 * sub/b.txt and Updater.exe; the installed folder holds an older a.dll and old.dll. The first test
 * zips the published files, runs a BaseUpdateChecker subclass and reads back the update file it
 * writes into the installed folder. The second test builds the instruction list directly from two
 * file listings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GallaTor.UI.Core;
using GallaTor.Update;
using Xunit;

namespace GallaTor.Tests.Update;

/// <summary>
/// Checker used by the tests. It passes the published folder to the base, fixes the updater and
/// update-file names that the asserts read back, and points the local base folder at the installed
/// copy.
/// </summary>
public sealed class MonAppliUpdateChecker(DirectoryInfo source, DirectoryInfo local) : BaseUpdateChecker("MonAppli", source, null)
{
    protected override string UpdateProgramName => "Updater.exe";
    protected override string UpdateConfigFileName => "MonAppli.maj";
    protected override bool ForceToUpdate => true;
    protected override IEnumerable<string> IgnorePathOrExt => null;
    protected override bool RunUpdateProg => false;
    protected override bool IsUnitTesting => true;
    protected override DirectoryInfo LocalBaseDirectory => local;
}

[Collection("MessageLogger")]
public sealed class UpdateTests : IDisposable
{
    /// <summary>
    /// xUnit creates a new instance for each test, so each test gets its own folder tree under a
    /// fresh 32-digit Guid; Dispose deletes it recursively.
    /// </summary>
    private readonly string _root = Path.Combine(Path.GetTempPath(), "gt-upd-" + Guid.NewGuid().ToString("N"));
    private readonly DirectoryInfo _source;
    private readonly DirectoryInfo _local;

    public UpdateTests()
    {
        _source = Directory.CreateDirectory(Path.Combine(_root, "publie"));
        _local = Directory.CreateDirectory(Path.Combine(_root, "poste"));
        Directory.CreateDirectory(Path.Combine(_source.FullName, "sub"));
        File.WriteAllText(Path.Combine(_source.FullName, "a.dll"), "version 2");
        File.WriteAllText(Path.Combine(_source.FullName, "sub", "b.txt"), "texte");
        File.WriteAllText(Path.Combine(_source.FullName, "Updater.exe"), "maj");
        File.WriteAllText(Path.Combine(_local.FullName, "a.dll"), "version 1");
        File.WriteAllText(Path.Combine(_local.FullName, "old.dll"), "ancien");
    }

    public void Dispose() => Directory.Delete(_root, true);

    [Fact]
    public void PublishThenCheckAnInstalledFolder()
    {
        var publication = new Publication("MonAppli");
        // Only *.dll and *.txt files are packed. The zip is then expected inside the published
        // folder under the publication's own file name.
        publication.SaveFilesToZip(_source, ["*.dll", "*.txt"], Directory.CreateDirectory(Path.Combine(_root, "prod")));
        var zip = new FileInfo(Path.Combine(_source.FullName, publication.ZipFileName));

        UserMessage.Initialize(null, new ConsoleMessage(false), new ConsoleMessage(false), null, null);
        var action = new MonAppliUpdateChecker(_source, _local).Check(zip);

        Assert.Equal(UpdateCheckerAction.ExitMainApp, action);
        var sep = Path.DirectorySeparatorChar;
        var maj = File.ReadAllText(Path.Combine(_local.FullName, "MonAppli.maj"));
        // The update file must name the published folder with a trailing separator and contain a
        // /M: entry with both a.dll and sub/b.txt. It must also put old.dll, which exists only in
        // the installed copy, right after /S:.
        Assert.Contains(" /D:" + _source.FullName + sep + " ", maj);
        Assert.Contains("/M:", maj);
        Assert.Contains(sep + "a.dll", maj);
        Assert.Contains(sep + "sub" + sep + "b.txt", maj);
        Assert.Contains("/S:" + sep + "old.dll", maj);
    }

    [Fact]
    public void UpdateInstructionsFromListedFiles()
    {
        var fs = new System.IO.Abstractions.FileSystem();
        var installed = UpdateHelper.ListApplicationFiles(fs.DirectoryInfo.New(_local.FullName), null);
        // The *.exe pattern keeps Updater.exe out of the published listing, so no instruction
        // mentions it.
        var published = UpdateHelper.ListApplicationFiles(fs.DirectoryInfo.New(_source.FullName), ["*.exe"]);

        var instructions = UpdateHelper.BuildUpdates(installed, published).ToList();

        // Names are sorted so the comparison doesn't depend on the order BuildUpdates yields them.
        // a.dll differs and b.txt is new; both appear by bare file name. old.dll, missing from the
        // published side, must be the single delete.
        Assert.Equal(["a.dll", "b.txt"], instructions.Where(i => i.Action == UpdateAction.Dowload).Select(i => i.FileFullName).OrderBy(n => n));
        Assert.Equal("old.dll", Assert.Single(instructions, i => i.Action == UpdateAction.Delete).FileFullName);
    }
}
