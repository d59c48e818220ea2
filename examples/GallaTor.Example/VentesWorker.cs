using System.Data;
using GallaTor.Data.PostgreSql;
using GallaTor.Hosting;
using GallaTor.Data;
using Microsoft.Extensions.Options;
using Npgsql;

namespace GallaTor.Example;

/// <summary>Accès du programme à sa base PostgreSQL.</summary>
public sealed class VentesWorker : PostgreSqlWorker, ISingletonAppService
{
    public VentesWorker(IOptions<ExempleSettings> options)
        : base(BuildConnectionString(options.Value.Serveur, options.Value.Port, options.Value.Utilisateur, options.Value.MotDePasse, options.Value.Base), "public")
    {
    }

    /// <summary>Au premier lancement : crée la base du programme et sa table des ventes, remplie de quelques ventes.</summary>
    public void Preparer()
    {
        if (!CheckConnection())
            CreateDatabase();
        ExecuteNonQuery(CommandType.Text, "CREATE TABLE IF NOT EXISTS vente (id serial PRIMARY KEY, annee int NOT NULL, region varchar(20) NOT NULL, client varchar(50) NOT NULL, montant numeric(10,2) NOT NULL)");
        if ((long)ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM vente") == 0)
            ExecuteNonQuery(CommandType.Text, "INSERT INTO vente (annee, region, client, montant) " +
                "SELECT a, r, 'Client ' || c, (a % 10) * 100 + c * 37.5 + length(r) * 12.25 " +
                "FROM generate_series(2022, 2025) a, unnest(ARRAY['Nord', 'Sud', 'Est', 'Ouest']) r, generate_series(1, 6) c");
    }

    /// <summary>Les ventes d'une année et d'une région ; <paramref name="suivi"/> reçoit le début et la fin de la requête.</summary>
    public DataTable Ventes(EventHandler<DataProcessingEventArgs> suivi, int annee, string region) =>
        GetDataTable(suivi, CommandType.Text, "SELECT client, montant FROM vente WHERE annee = @annee AND region = @region ORDER BY client",
            new NpgsqlParameter("annee", annee), new NpgsqlParameter("region", region));
}
