using System;
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Opens the help document (GlobModl.HelpDoc beside the program) in the system's viewer, and
    /// closes the viewers it opened. The document has no topic anchors, so every topic opens it
    /// at its start.
    /// </summary>
    public class HelpSystem
    {
        private static Process viewer;

        public void Activate(int topic)
        {
            try
            {
                // Mono's shell-execute of a document fails ("Access denied"); there xdg-open opens it.
                viewer = Environment.OSVersion.Platform == PlatformID.Unix ? Process.Start("xdg-open", "\"" + GlobModl.AppPath + GlobModl.HelpDoc + "\"") : Process.Start(GlobModl.AppPath + GlobModl.HelpDoc);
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
                viewer.CloseMainWindow();
            viewer = null;
        }
    }
}
