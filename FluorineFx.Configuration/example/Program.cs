using System;
using FluorineFx.Configuration;

/// <summary>
/// Sets the server settings through one read of FxConfiguration.Instance and reads them back
/// through another.
/// </summary>
class Program
{
    static void Main(string[] args)
    {
        FxConfiguration setter = FxConfiguration.Instance;
        setter.ServiceName = args.Length > 0 ? args[0] : "norvonor";
        setter.LocalAddress = "127.0.0.1";
        setter.ListenedPort = 1935;

        FxConfiguration reader = FxConfiguration.Instance;
        Console.WriteLine("Same object: " + ReferenceEquals(setter, reader));
        Console.WriteLine(reader.ServiceName + " on " + reader.LocalAddress + ":" + reader.ListenedPort);
    }
}
