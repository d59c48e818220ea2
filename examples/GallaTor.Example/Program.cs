using System.IO;
using System.Windows.Forms;
using GallaTor.Hosting;
using GallaTor.Hosting.Startup;
using GallaTor.Logging;
using GallaTor.Serilog;
using GallaTor.Winforms.Krypton.Forms;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using PdfSharp.Fonts;
using Serilog;
using Serilog.Events;

namespace GallaTor.Example;

/// <summary>
/// Programme d'exemple : démarre par la mise en place Hosting de la bibliothèque, lit ses paramètres
/// (appsettings.json à côté du programme) et ouvre la fenêtre des ventes.
/// Avec <c>--check</c>, la fenêtre se ferme d'elle-même une fois remplie et son rapport écrit (code de sortie 0 si tout a marché).
/// </summary>
internal static class Program
{
    [STAThread]
    private static int Main(string[] args)
    {
        var builder = Host.CreateEmptyApplicationBuilder(new HostApplicationBuilderSettings { ContentRootPath = AppDomain.CurrentDomain.BaseDirectory });
        using var logs = SerilogFactory.Create(SerilogSinks.Console, LogEventLevel.Information);
        using var host = builder.Setup(logs, false)
            .AddSerilog((config, sortie, niveau) => config.WriteTo.Console(restrictedToMinimumLevel: niveau))
            .MapSettings<ExempleSettings>("Exemple")
            .RegisterServices(b =>
            {
                // VentesWorker (ISingletonAppService) et FenetreVentes (BaseForm) sont trouvés dans ce programme.
                b.ApplicationBuilder.Services.RegisterAppServices(b.LoggerFactory, "GallaTor.Example.exe");
                b.ApplicationBuilder.Services.RegisterDerivedClassesFrom<BaseForm>(b.LoggerFactory, DIRegisterMode.Transient, true, "GallaTor.Example.exe");
            })
            .Build();

        GlobalFontSettings.FontResolver = new PolicesLiberation();
        Application.EnableVisualStyles();
        host.Services.GetRequiredService<VentesWorker>().Preparer();
        using var fenetre = host.Services.GetRequiredService<FenetreVentes>();
        fenetre.Verification = args.Contains("--check");
        Application.Run(fenetre);
        return !fenetre.Verification || fenetre.Verifiee ? 0 : 1;
    }

    /// <summary>Source de polices de PDFsharp sous Linux : Liberation Sans (paquet Debian fonts-liberation) pour toutes les familles.</summary>
    private sealed class PolicesLiberation : IFontResolver
    {
        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic) =>
            new FontResolverInfo("LiberationSans-" + (isBold ? (isItalic ? "BoldItalic" : "Bold") : (isItalic ? "Italic" : "Regular")));

        public byte[] GetFont(string faceName) => File.ReadAllBytes("/usr/share/fonts/truetype/liberation/" + faceName + ".ttf");
    }
}

/// <summary>Paramètres du programme (section « Exemple »), à remplacer par les variables d'environnement Exemple__Port, etc.</summary>
public sealed class ExempleSettings : IApplicationSettings
{
    public string Serveur { get; set; }
    public string Port { get; set; }
    public string Utilisateur { get; set; }
    [HideInLog]
    public string MotDePasse { get; set; }
    public string Base { get; set; }
}
