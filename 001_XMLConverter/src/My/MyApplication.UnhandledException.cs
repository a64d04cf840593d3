/*
 * Ends the application at once on any unhandled exception, without showing a message or recording
 * the error.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
namespace XMLConverter.My {
    partial class MyApplication {
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void _UnhandledException(object sender, Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs e)
        {
            ProjectData.EndApp();
        }
    }
}
