using System;

namespace NorreRo {
    // Plays the host's part: loads the plug-in, initializes it with the runtime info given on the
    // command line (null when none is given) and asks it for its command.
    public static class Program {
        public static void Main(string[] args) {
            ZALLAREX_Plugin plugin = new ZALLAREX_Plugin();
            int result = plugin.OnInitialize(args.Length > 0 ? args[0] : null);
            Console.WriteLine("OnInitialize returned " + result);
            Console.WriteLine("QueryCommand returned " + (plugin.QueryCommand() ?? "null"));
        }
    }
}
