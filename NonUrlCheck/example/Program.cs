using System;
using System.IO;
using System.Linq;

namespace NonUrlCheck.Example
{
    // Usage: NonUrlCheck.Example.exe <url> <saveDir> <topDir URL>
    // Prints the save path of the URL and, where that file is saved, rewrites its links to the
    // top URL into relative local links.
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length != 3)
            {
                Console.Error.WriteLine("usage: NonUrlCheck.Example.exe <url> <saveDir> <topDir URL>");
                return 2;
            }
            string relFil = "", que1 = "", que2 = "", fpath = "";
            clsUrlUtil.RelFilQue(args[0], Path.GetFullPath(args[1]), "index.html", ref relFil, ref que1, ref que2, ref fpath);
            Console.WriteLine("save path: " + fpath);
            if (File.Exists(fpath))
            {
                var before = clsUrlUtil.ReadBinary_A(fpath);
                var ctp = fpath.EndsWith(".css", StringComparison.OrdinalIgnoreCase) ? "text/css" : "text/html";
                var after = clsUrlUtil.ChgLocalUrl(args[0], args[2], args[1], "index.html", null, ctp, null);
                Console.WriteLine(before.SequenceEqual(after) ? "unchanged" : "links rewritten");
            }
            return 0;
        }
    }
}
