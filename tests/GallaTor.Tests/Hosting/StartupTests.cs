/*
 * Starts a generic host from a temporary content root and checks how settings, services, logging
 * and the application context come together. It then checks that an init failure carries its error
 * and that the error survives a JSON round trip. Settings are layered from appsettings.json,
 * secrets.json and an environment variable, and the expected values show which source wins. The
 * small types above the tests feed the host: a sink that keeps rendered messages, a singleton
 * service, and worker classes found by scanning the test assembly. A user, a permission, a context
 * and an application are used to start the context.
 */
using System;
using System.Collections.Generic;
using System.IO;
using GallaTor.Domain.Authorization;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Primitives;
using GallaTor.Domain.Authorization.StrongIds;
using ApplicationId = GallaTor.Domain.Authorization.StrongIds.ApplicationId;
using GallaTor.Hosting;
using GallaTor.Hosting.Startup;
using GallaTor.Security;
using GallaTor.Serilog;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;
using Microsoft.Extensions.Options;
using Serilog.Core;
using Serilog.Events;
using Xunit;

namespace GallaTor.Tests.Hosting;

/// <summary>
/// Keeps each event's rendered message, so tests can check the text after the property values are
/// filled in.
/// </summary>
public sealed class ListSink : ILogEventSink
{
    public List<string> Messages { get; } = [];
    public void Emit(LogEvent logEvent) => Messages.Add(logEvent.RenderMessage());
}

/// <summary>
/// Carries the marker interface for RegisterAppServices. The host test expects this class to
/// resolve after the test assembly is scanned.
/// </summary>
public sealed class ClockService : ISingletonAppService
{
    public DateTime Now => DateTime.Now;
}

/// <summary>
/// Worker hierarchy for RegisterDerivedClassesFrom. Only the concrete class is expected to be
/// registered, and the abstract one resolves to null.
/// </summary>
public abstract class BaseWorkerForTest { }
public abstract class AbstractWorkerForTest : BaseWorkerForTest { }
public class PlainWorkerForTest : BaseWorkerForTest { }

public sealed class TestUser : IUser
{
    public UserId Id { get; } = new(1);
    public string Login => "jdupont";
    public string Nom => "Dupont";
    public string Prenom => "Jean";
    public string NomPrenom => "Dupont Jean";
    public string Courriel => string.Empty;
    public string Domaine => string.Empty;
    public string AccountType => string.Empty;
    public bool Active => true;
    public bool IsAdministrator => false;
    public bool IsSystem => false;
    public bool IsDomainUser => false;
    public DateTimeOffset? LastAuthRequest => null;
    public string CdOrganisme => string.Empty;
    public IReadOnlyCollection<RoleId> Roles { get; } = [new RoleId(2)];
}

public sealed class TestPermission : IBasePermissionSet
{
    public RessourceId RessourceId { get; set; }
    public string RessourceCode { get; set; }
    public bool Acces { get; set; }
    public bool Visualisation { get; set; }
    public bool Execution { get; set; }
    public bool Ajout { get; set; }
    public bool Modification { get; set; }
    public bool Suppression { get; set; }
    public bool Special { get; set; }
}

public sealed class TestAppContext : BaseAppContext<TestAppContext, TestUser>
{
    public AppInitResult Start(StartToken token, TestUser user, PermissionSet permissions)
    {
        // The application id comes from the token. SetUser stores the user with its permissions
        // before the result tells the caller to go on loading.
        CurrentApplicationId = token.Application.Id;
        SetUser(user, permissions, true);
        return AppInitResult.ContinueLoading(0);
    }
}

public sealed class TestApplication : IApplication
{
    public ApplicationId Id { get; } = new(7);
    public string Code => "APP";
    public string Nom => "Application";
}

public class StartupTests
{
    [Fact]
    public void GenericHostStartsWithSettingsServicesAndLogger()
    {
        var root = Path.Combine(Path.GetTempPath(), "gt-host-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(root);
        File.WriteAllText(Path.Combine(root, "appsettings.json"),
            "{ \"Serilog\": { \"MinimumLevel\": \"Information\" }, \"PasswordPolicy\": { \"MinimumLength\": 8 } }");
        File.WriteAllText(Path.Combine(root, "secrets.json"), "{ \"PasswordPolicy\": { \"NeedsDigit\": true } }");
        // The environment variable overrides the file's minimum length, so 12 is expected rather
        // than 8. The finally block clears the variable so later tests don't see it.
        Environment.SetEnvironmentVariable("PasswordPolicy__MinimumLength", "12");
        var sink = new ListSink();
        try
        {
            var hostBuilder = Host.CreateEmptyApplicationBuilder(new HostApplicationBuilderSettings { ContentRootPath = root, EnvironmentName = "Production" });
            using var factory = SerilogFactory.Create(SerilogSinks.Console, LogEventLevel.Information);
            using var host = hostBuilder.Setup(factory, true)
                .AddSerilog((lc, defaultSink, level) => lc.WriteTo.Sink(sink))
                .MapSettings<PasswordPolicySettings>("PasswordPolicy")
                .RegisterServices(b =>
                {
                    b.ApplicationBuilder.Services.RegisterAppServices(b.LoggerFactory, "GallaTor.Tests.dll");
                    // Registers every class in the test assembly derived from the base worker, as
                    // transient. The asserts below show that the abstract class is skipped.
                    b.ApplicationBuilder.Services.RegisterDerivedClassesFrom<BaseWorkerForTest>(b.LoggerFactory, DIRegisterMode.Transient, false, "GallaTor.Tests.dll");
                })
                .Build();

            var policy = host.Services.GetRequiredService<IOptions<PasswordPolicySettings>>().Value;
            Assert.Equal(12, policy.MinimumLength);
            // NeedsDigit exists only in secrets.json, so this checks that the file is merged with
            // appsettings.json.
            Assert.True(policy.NeedsDigit);
            Assert.NotNull(host.Services.GetRequiredService<ClockService>());
            Assert.NotNull(host.Services.GetRequiredService<PlainWorkerForTest>());
            Assert.Null(host.Services.GetService<AbstractWorkerForTest>());

            host.Services.GetRequiredService<ILogger<StartupTests>>().LogInformation("Application {Name} started", "test");
            // The structured value is rendered inside quotes, which is why the expected message
            // holds the quoted name.
            Assert.Contains("Application \"test\" started", sink.Messages);
            host.Services.GetRequiredService<global::Serilog.ILogger>().Information("direct");
            Assert.Contains("direct", sink.Messages);

            var permissions = new PermissionSet([new TestPermission { RessourceId = new RessourceId(3), RessourceCode = "FACT", Acces = true }]);
            var result = TestAppContext.Current.Start(new StartToken { Application = new TestApplication() }, new TestUser(), permissions);
            Assert.Equal(AppInitAction.ContinueLoading, result.Action);
            Assert.Equal(new ApplicationId(7), TestAppContext.Current.CurrentApplicationId);
            // Access is granted through the code of the one permission, which has only Acces set.
            // Asked by id for Suppression on the same resource, the answer is false.
            Assert.True(TestAppContext.Current.IsGranted("FACT", PermissionType.Acces));
            Assert.False(TestAppContext.Current.IsGranted(new RessourceId(3), PermissionType.Suppression));
        }
        finally
        {
            Environment.SetEnvironmentVariable("PasswordPolicy__MinimumLength", null);
            Directory.Delete(root, true);
        }
    }

    [Fact]
    public void InitErrorCarriesTheRuntimeErrorAndErreurSurvivesJson()
    {
        var erreur = Erreur.CreateAppError("Config.Absente", "Section absente", System.Net.HttpStatusCode.NotFound);

        // Throw raises the exception itself. Its message is expected to hold the stage name in
        // single quotes and the error as code, status number in brackets and text.
        var ex = Assert.Throws<ApplicationInitException>(() => ApplicationInitException.Throw(RuntimeError.FromError(erreur), "Configuration"));
        var copie = System.Text.Json.JsonSerializer.Deserialize<Erreur>(System.Text.Json.JsonSerializer.Serialize(erreur));

        Assert.Contains("'Configuration'", ex.Message);
        Assert.Contains("Config.Absente [404] : Section absente", ex.Message);
        // Equality after the JSON round trip and an equal ToString output show that every field is
        // read back.
        Assert.Equal(erreur, copie);
        Assert.Equal(erreur.ToString(), copie.ToString());
    }
}
