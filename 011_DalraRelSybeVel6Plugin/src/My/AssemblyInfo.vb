Imports System.Reflection
Imports System.Runtime.InteropServices

' Allgemeine Informationen über eine Assembly. Registration liest AssemblyTrademark: zwei Ziffern
' (Startindex, Länge) und danach den Namen.
<Assembly: AssemblyTitle("DalraRel SybeVel6 Plugin")>
<Assembly: AssemblyDescription("DalraRel SybeVel6 Plugin")>
<Assembly: AssemblyCompany("DalraRel")>
<Assembly: AssemblyProduct("DalraRel SybeVel6")>
<Assembly: AssemblyCopyright("DalraRel")>
<Assembly: AssemblyTrademark("28SybeVel6")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("6.0.0.0")>
<Assembly: AssemblyFileVersion("6.0.0.0")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("DalraRelSybeVel6Plugin.Tests")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("DalraRelSybeVel6Plugin.MenuCommands.Tests")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("DalraRelSybeVel6Plugin.BrowserTab.Tests")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("DalraRelSybeVel6Plugin.ActPlus.Tests")>
