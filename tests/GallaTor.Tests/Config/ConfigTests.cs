/*
 * Checks that DotEnv loads a .env file into process environment variables, that a configuration
 * tree dumps as JSON with typed values, and that the machine and program descriptions are filled
 * in.
 */
using System.IO.Abstractions;
using GallaTor.Config;
using Microsoft.Extensions.Configuration;
using Xunit;

namespace GallaTor.Tests.Config;

public class ConfigTests
{
    [Fact]
    public void DotEnvSetsTheVariablesOfItsKeyValueLines()
    {
        var fs = new FileSystem();
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".env");
        File.WriteAllLines(path, ["GALLATOR_TEST_A=un", "GALLATOR_TEST_B=", "# commentaire", "GALLATOR_TEST_C=Server=srv;Database=db"]);
        try
        {
            Assert.True(DotEnv.Load(fs.FileInfo.New(path)));
            Assert.Equal("un", Environment.GetEnvironmentVariable("GALLATOR_TEST_A"));
            // The empty value is expected to leave the variable unset, and the comment line is
            // expected to be skipped.
            Assert.Null(Environment.GetEnvironmentVariable("GALLATOR_TEST_B"));
            // Only the first equals sign splits the key from the value, so the connection string
            // keeps its own.
            Assert.Equal("Server=srv;Database=db", Environment.GetEnvironmentVariable("GALLATOR_TEST_C"));
        }
        finally
        {
            File.Delete(path);
        }

        Assert.False(DotEnv.Load(fs.FileInfo.New(path)));
    }

    [Fact]
    public void ConfigurationDumpsAsTypedJson()
    {
        IConfiguration config = new ConfigurationBuilder().AddInMemoryCollection(new Dictionary<string, string>
        {
            ["App:Nom"] = "Test",
            ["App:Actif"] = "true",
            ["App:Ports:0"] = "80",
            ["App:Ports:1"] = "443",
        }).Build();

        string json = config.ToJson().ToJsonString();
        // The expected text has its keys sorted, "true" and the ports written as JSON literals,
        // and the indexed keys 0 and 1 gathered into an array.
        Assert.Equal("{\"App\":{\"Actif\":true,\"Nom\":\"Test\",\"Ports\":[80,443]}}", json);
    }

    [Fact]
    public void MachineAndProgramDescribeThemselves()
    {
        var machine = new MachineInfo();
        Assert.False(string.IsNullOrEmpty(machine.Name));
        Assert.Contains("FqdName : " + machine.FqdName, machine.AllPropertiesMessage);

        var program = new ProgramInfo();
        Assert.Equal(System.Reflection.Assembly.GetEntryAssembly().GetName().Name, program.Name);
        Assert.True(program.Location.Exists);
        Assert.NotNull(program.ExeVersion);
    }
}
