/*
 * Builds API call descriptions from a route template and checks the resulting endpoint, payload
 * and headers without sending anything. CommandesApi fills the version into the template and adds
 * path segments and query parameters for a search. It also makes a POST call that carries an order
 * as its payload.
 */
using System;
using System.IdentityModel.Tokens.Jwt;
using System.Net.Http;
using GallaTor.Net.Http;
using Xunit;

namespace GallaTor.Tests.Net;

public sealed class Commande(string client, int quantite)
{
    public string Client { get; } = client;
    public int Quantite { get; } = quantite;
}

public sealed class CommandesApi() : BaseApiCallBuilder("api/v{0}/commandes")
{
    public EmptyApiCall Rechercher(string client, DateTime depuis, DateOnly jour, TimeOnly heure, byte page, bool archivees)
    {
        // The version number 2 replaces the template placeholder, giving api/v2/commandes.
        var call = NewEmptyCall(HttpMethod.Get, 2);
        call.AddPath("recherche", client);
        call.AddParam("depuis", depuis);
        call.AddParam("jour", jour);
        call.AddParam("heure", heure);
        call.AddParam("page", page);
        call.AddParam("taille", 50);
        call.AddParam("archivees", archivees);
        return call;
    }

    public ApiCall<Commande> Creer(Commande commande) => NewRequestCall(HttpMethod.Post, 1, commande);
}

public class ApiCallTests
{
    [Fact]
    public void ApiCallsDescribeRouteParametersAndHeaders()
    {
        var api = new CommandesApi();

        var get = api.Rechercher("DUPONT", new DateTime(2024, 3, 5, 14, 30, 0), new DateOnly(2024, 3, 5), new TimeOnly(8, 15, 0), 3, false);
        var post = api.Creer(new Commande("DUPONT", 4));
        var raw = new JwtSecurityTokenHandler().WriteToken(new JwtSecurityToken("emetteur", "api"));
        post.AddJwtToken(new JwtSecurityToken(raw));
        post.AddHttpHeader("X-Poste", "P12");

        Assert.Equal(HttpMethod.Get, get.Method);
        // Path values follow the route, and each parameter appears in the order it was added.
        // Dates, times and booleans take the invariant forms shown.
        Assert.Equal("api/v2/commandes/recherche/DUPONT?depuis=2024-03-05T14:30:00&jour=2024-03-05&heure=08:15:00&page=3&taille=50&archivees=false", get.Endpoint);
        Assert.Equal("api/v1/commandes", post.Endpoint);
        Assert.Equal(4, post.Payload.Quantite);
        // AddJwtToken turns the token into a Bearer Authorization header, and the call is then no
        // longer anonymous.
        Assert.Equal("Bearer " + raw, post.HttpHeaders["Authorization"]);
        Assert.Equal("P12", post.HttpHeaders["X-Poste"]);
        Assert.False(post.IsAnonymous);
    }

    [Fact]
    public void SameHeaderOrParameterTwiceIsRefused()
    {
        var call = new CommandesApi().Creer(new Commande("A", 1));
        call.AddHttpHeader("X-Poste", "P1");
        call.AddParam("n", 1);

        // Adding a header or query parameter under a name already used throws rather than
        // replacing the value.
        Assert.Throws<InvalidOperationException>(() => call.AddHttpHeader("X-Poste", "P2"));
        Assert.Throws<InvalidOperationException>(() => call.AddParam("n", 2));
    }
}
