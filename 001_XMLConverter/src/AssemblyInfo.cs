using System;
using System.Reflection;
using System.Runtime.InteropServices;

// Allgemeine Informationen über eine Assembly werden über die folgenden 
// Attribute gesteuert. Ändern Sie diese Attributwerte, um die Informationen zu ändern,
// die einer Assembly zugeordnet sind.

// Die mit einer Assembly verknüpften Titelinformationen ändern
[assembly: AssemblyTitle("XMLConverter RS5 (Version: 8.0.0.0)")]
[assembly: AssemblyCopyright("Copyright ©  2004-2019 by ZenraRex")]
[assembly: AssemblyFileVersion("8.0.0.0")]
[assembly: AssemblyDescription("")]
[assembly: AssemblyCompany("TALNOVIA.CO")]
[assembly: AssemblyProduct("xml Converter")]
[assembly: AssemblyTrademark("")]
[assembly: Guid("d84105fd-253d-43e8-8d96-390489c1c4c9")]
[assembly: AssemblyVersion("8.0.0.0")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("XMLConverter.Tests")]



// Setzt ComVisible auf "false", sodass Typen in dieser Assembly für COM-Komponenten unsichtbar
// sind.  Wenn Sie auf einen Typ in dieser Assembly von
// COM aus zugreifen müssen, legen Sie das ComVisible-Attribut für diesen Typen auf "true" fest.
[assembly: ComVisible(false)]
