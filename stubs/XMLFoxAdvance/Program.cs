// Stand-in for the outside XML editor XMLFoxAdvance.exe. It records the file it was started with
// (a line "<time>\t<file>" appended to received.log beside it) and shows that it received it.
using System;
using System.IO;
using System.Windows.Forms;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        string file = string.Join(" ", args);
        // The program may be started by a Windows-style path ("...\XMLFox\XMLFoxAdvance.exe").
        string dir = Path.GetDirectoryName(typeof(Program).Assembly.Location.Replace('\\', Path.DirectorySeparatorChar));
        File.AppendAllText(Path.Combine(dir, "received.log"),
            DateTime.Now.ToString("s") + "\t" + file + Environment.NewLine);
        MessageBox.Show(file == "" ? "Started without a file." : "Received: " + file,
            "XMLFoxAdvance stand-in");
    }
}
