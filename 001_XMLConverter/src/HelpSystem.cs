using System;
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Opens the help document (GlobModl.HelpDoc beside the program) in the system's viewer
    /// (through xdg-open on Linux, where Mono cannot start a document itself); Close ends the
    /// process it started (on Linux xdg-open, whose viewer stays open). The document has no
    /// topic anchors, so every topic opens it at its start.
    /// </summary>
    public class HelpSystem
    {
        private static Process viewer;

        public void Activate(int topic)
        {
            try
            {
                if (Environment.OSVersion.Platform == PlatformID.Unix)
                    viewer = Process.Start("xdg-open", "\"" + GlobModl.AppPath + GlobModl.HelpDoc + "\"");
                else
                    viewer = Process.Start(GlobModl.AppPath + GlobModl.HelpDoc);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                System.Windows.Forms.MessageBox.Show(ex.Message + "\n" + GlobModl.AppPath + GlobModl.HelpDoc, "Help");
                ProjectData.ClearProjectError();
            }
        }

        public void Close()
        {
            if (viewer != null && !viewer.HasExited)
                viewer.Kill();
            viewer = null;
        }
    }
}
