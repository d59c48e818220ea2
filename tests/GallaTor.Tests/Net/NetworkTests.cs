/*
 * Checks the reachability helpers against a host read from an environment variable, loopback by
 * default. It covers ping and a server check that is true only while a listener holds the port.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using GallaTor.Common;
using Xunit;

namespace GallaTor.Tests.Net;

public class NetworkTests
{
    private static readonly string Host = Environment.GetEnvironmentVariable("GALLATOR_TEST_HOST") ?? "127.0.0.1";

    [Fact]
    public void PingAnswersOnLoopback()
    {
        Assert.True(Reseau.PingTest(Host));
        Assert.False(Reseau.PingTest(string.Empty));
    }

    [Fact]
    public async Task ServerAvailableOnlyWhileItsPortListens()
    {
        // Port 0 lets the system pick a free port, which is read back from the bound endpoint.
        var listener = new TcpListener(IPAddress.Parse(Host), 0);
        listener.Start();
        int port = ((IPEndPoint)listener.LocalEndpoint).Port;
        var server = new ServerInformation(Host, port);

        Assert.True(await server.CheckAvailabilityAsync(2000));
        listener.Stop();
        Assert.False(await server.CheckAvailabilityAsync(2000));
    }
}
