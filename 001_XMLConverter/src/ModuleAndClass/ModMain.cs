namespace ModuleAndClass
{
    /// <summary>
    /// Product and licence texts read by the start-up. Declared empty: their text is not part of
    /// this code.
    /// </summary>
    internal static class ModMain
    {
        public static string PubLabel = "", ProdGroup = "", ProdInfo = "", ProdCopy = "", PubValue = "", PubIcon = "", ProjName = "",
            MainProc = "", SaveTag = "", ProdNumb = "", PubLink = "", AppShellPath = "", PubDesc = "", PubText = "", ProdLegal = "", SectInfo = "";
    }
}
