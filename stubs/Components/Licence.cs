// Stand-in for the outside licence/registration component that both programs start with
// (the console's ConverterOptions, the desktop's formMain). It answers "not registered,
// trial over" and never quits the program, so both programs run in their demo mode.
// It accepts no key and makes none.
namespace Common
{
    public class ConverterOptions
    {
        public string AppTitle;
        public double AppVersion;
        public string ProductCode;
        public string ProductKey;
        public int TrialDays;
        public string RegCode;
        public int ExpireDays;
        public int BufferSize;
        public string ProductName;
        public string RegistrySection;

        public void InitApp(string[] args) { }

        public bool IsRegExpired => false;
        public bool CurrentStatus => true;
        public bool IsExpired => true;
    }
}

namespace XMLConverter
{
    public class formMain
    {
        public string appName;
        public double formWidth;
        public string formNumber;
        public string SysODBC;
        public int SysOLEDB;
        public string formHeight;
        public string formCall;
        public string formDeepness;
        public int formBackground;
        public string formOpen;
        public string formFront;
        public string formMarker;

        public void ShowForm(string[] args) { }

        public bool formClose => false;
        public bool formSize => true;
        public bool formSizeExprd => true;
    }
}
