using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

/// <summary>
/// A proxy on 127.0.0.1 that answers every request with the page its reply function makes from the
/// request line, and keeps the request lines.
/// </summary>
internal sealed class TestProxy : IDisposable
{
    private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
    public readonly List<string> Requests = new List<string>();

    public TestProxy(Func<string, string> reply)
    {
        listener.Start();
        new Thread(() =>
        {
            try
            {
                while (true)
                {
                    using (TcpClient client = listener.AcceptTcpClient())
                    using (var reader = new StreamReader(client.GetStream()))
                    {
                        string line = reader.ReadLine();
                        lock (Requests) Requests.Add(line);
                        while (!string.IsNullOrEmpty(reader.ReadLine())) { }
                        byte[] body = System.Text.Encoding.UTF8.GetBytes(reply(line));
                        byte[] head = System.Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK\r\nContent-Length: " + body.Length + "\r\nConnection: close\r\n\r\n");
                        client.GetStream().Write(head, 0, head.Length);
                        client.GetStream().Write(body, 0, body.Length);
                    }
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }) { IsBackground = true }.Start();
    }

    public int Port
    {
        get { return ((IPEndPoint)listener.LocalEndpoint).Port; }
    }

    /// <summary>
    /// Makes web requests go through this proxy, as http_proxy does for the programs.
    /// </summary>
    public void Use()
    {
        WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + Port + "/");
    }

    public void Dispose()
    {
        listener.Stop();
    }
}
