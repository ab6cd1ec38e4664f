// Stand-in for SQL Server, which isn't on this machine (see TdsServer). Start:
//   mono SqlServer.exe [port [database file]]
// port 1433 and DALIBuildings.db in the working folder unless given; a new file gets the schema.
using System;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 1433;
            string file = args.Length > 1 ? args[1] : "DALIBuildings.db";
            TdsServer server = new TdsServer(file, port);
            server.Start();
            Console.WriteLine("SQL Server stand-in on 127.0.0.1," + server.Port + " over " + file);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
