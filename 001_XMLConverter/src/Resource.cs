namespace XMLConverter
{
    /// <summary>Resource strings: filter operators as frmFilter offers them, and the title suffix.</summary>
    internal static class Resource
    {
        public const string STR0077 = "begins with", STR0078 = "ends with", STR0079 = "contains", STR0277 = " - Filtered: ";
    }

    /// <summary>The names frmMain_Closing saves under; LoadSettings reads the same literals.</summary>
    internal static class SettingKeys
    {
        public const string AppName_WriteMethod = "XMLConverter", MappAppName = "XMLConverter", UTF_AppName = "XMLConverter",
            DGVResizeColumnsAppName = "XMLConverter", DGVResizeRowsSection = "Options", DGVAutoSizeColumnsSection = "Options",
            DGVResizeColumnsSection = "Options", MultipleTablesKey = "MultipleTables", AllowXslKey = "allowXSL", OfficeWordKey = "OfficeWord",
            DGVAllowUserToResizeColumnsKey = "DGVAllowUserToResizeColumns";
    }

    /// <summary>Tooltips and image file extensions of the print preview.</summary>
    internal static class zCommon
    {
        public const string srt_print = "Print", srt_Save = "Save", strEmf = ".emf", strExif = ".exif", strGif = ".gif", strJpg = ".jpg",
            strJpeg = ".jpeg", strPng = ".png", strTif = ".tif", strTiff = ".tiff", strWmf = ".wmf";
    }
}
