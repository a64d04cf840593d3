using System;
using System.CodeDom.Compiler;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Windows.Forms;
using System.ComponentModel;
namespace XMLConverter.My {
    [GeneratedCode("MyTemplate", "8.0.0.0"), EditorBrowsable(EditorBrowsableState.Never)]
    internal partial class MyApplication : WindowsFormsApplicationBase {
        private HandleWinInfo handleWin;

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        [STAThread]
        internal static void Main(string[] Args)
        {
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(UseCompatibleTextRendering);
            MyProject.Application.Run(Args);
        }

        private void _Startup(object Sender, StartupEventArgs e)
        {
            Exception processError;
            Exception argumentError;
            Exception copyError;
            formMain startForm;
            bool isMainProcess;
            try {
                Process[] processes;
                processes = System.Diagnostics.Process.GetProcessesByName(ModuleAndClass.ModMain.ProjName);
                isMainProcess = Operators.CompareString(processes[0].ProcessName, ModuleAndClass.ModMain.MainProc, false) == 0;
                if (isMainProcess)
                {
                    GlobModl.AppPath = processes[0].MainModule.FileName;
                    GlobModl.AppPath = Strings.Mid(GlobModl.AppPath, 1, Strings.InStrRev(GlobModl.AppPath, ModuleAndClass.ModMain.SaveTag, -1, CompareMethod.Binary));
                }
            } catch (Exception ex) { ProjectData.SetProjectError(ex);
                processError = ex;
                ProjectData.ClearProjectError();
            }
            var newStartForm = new formMain();
            startForm = newStartForm;
            startForm.appName = "XML Converter";
            startForm.formWidth = 8d * DateAndTime.Month(DateAndTime.Now) / DateAndTime.Month(DateAndTime.Now);
            startForm.formNumber = ModuleAndClass.ModMain.ProdNumb;
            startForm.SysODBC = "google[9]";
            startForm.SysOLEDB = Convert.ToInt32(Math.Round(30 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now)));
            startForm.formHeight = "";
            startForm.formCall = Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(90 * DateAndTime.Month(DateAndTime.Now) / (double)DateAndTime.Month(DateAndTime.Now)))));
            startForm.formDeepness = "000000100";
            startForm.formBackground = 1024;
            startForm.formOpen = "";
            startForm.formFront = "WindowsSetUp";
            startForm.formMarker = " Specifies par";
            int argIndex = 0;
            string[] arguments = new string[1];
            try {
                while (true)
                {
                    try {
                        arguments[argIndex] = e.CommandLine[argIndex];
                        arguments = (string[])Utils.CopyArray(arguments, new string[argIndex + 1 + 1]);
                        argIndex = argIndex + 1;
                    } catch (Exception ex) { ProjectData.SetProjectError(ex);
                        argumentError = ex;
                        ProjectData.ClearProjectError();
                        break;
                    }
                }
            } catch (Exception ex) { ProjectData.SetProjectError(ex);
                copyError = ex;
                ProjectData.ClearProjectError();
            }
            startForm.ShowForm(arguments);
            isMainProcess = startForm.formClose;
            if (isMainProcess)
            {
                return;
            }
            GlobModl.bConsoleApp = startForm.formSize;
            GlobModl.bConsoleAppExprd = startForm.formSizeExprd;
            startForm = null;
            CheckAccessEngine();
            My.MyProject.Forms.frmMain.Text = Conversions.ToString(Operators.AddObject("XML Converter", Interaction.IIf(GlobModl.bConsoleApp, Operators.AddObject(Operators.AddObject(" - ", Interaction.IIf(GlobModl.bConsoleAppExprd, "Demo", "Evaluation")), " version"), "")));
        }
        [DebuggerStepThrough()]
        public MyApplication() : base(AuthenticationMode.Windows)
        {
            Startup += _Startup;
            UnhandledException += _UnhandledException;
            handleWin = newHandleWin(SystemInformation.UserName);
            IsSingleInstance = false;
            EnableVisualStyles = true;
            SaveMySettingsOnExit = false;
            ShutdownStyle = ShutdownMode.AfterMainFormCloses;
        }
        [DebuggerStepThrough()]
        protected override void OnCreateMainForm()
        {
            MainForm = My.MyProject.Forms.frmMain;
        }
    }
}
