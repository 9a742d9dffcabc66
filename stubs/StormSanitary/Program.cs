// Stand-in for the storm and sanitary analysis program (StormSanitary.exe), which the water
// analysis plug-in (157) starts with the database connection as arguments. It records the
// arguments it was started with, one per line, in StormSanitary.args beside itself, and prints them.
using System;
using System.IO;

namespace StormSanitary
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StormSanitary.args");
            File.WriteAllLines(file, args);
            foreach (string arg in args)
                Console.WriteLine(arg);
            return 0;
        }
    }
}
