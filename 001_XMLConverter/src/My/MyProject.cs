namespace XMLConverter.My
{
    /// <summary>
    /// What the Visual Basic compiler generates as the My module: the application object and the
    /// default form instances.
    /// </summary>
    internal static class MyProject
    {
        private static MyApplication _application;
        internal static MyApplication Application => _application ??= new MyApplication();
        internal static MyForms Forms { get; } = new MyForms();

        internal sealed class MyForms
        {
            private frmMain _frmMain;
            public frmMain frmMain
            {
                get => _frmMain == null || _frmMain.IsDisposed ? (_frmMain = new frmMain()) : _frmMain;
                set => _frmMain = value;
            }
        }
    }
}
