Imports System.Reflection
Imports System.Runtime.InteropServices

' The Info form (FormInfo) shows these values; Company and Product also name the folder of the
' preferences and the call history (ApplicationData\Company\Product).
<Assembly: AssemblyTitle("TipTap")>
<Assembly: AssemblyDescription("Telephony for ACT: call monitoring, dialling and call history.")>
<Assembly: AssemblyCompany("DalraRel")>
<Assembly: AssemblyProduct("TipTap")>
<Assembly: AssemblyCopyright("Copyright © DalraRel")>
<Assembly: AssemblyTrademark("TipTap")>
<Assembly: CLSCompliant(True)>
<Assembly: ComVisible(False)>
<Assembly: Guid("6b0d3c51-8f0e-4a6e-9d55-0c1f3f2b7a41")>
<Assembly: AssemblyVersion("3.0.0.0")>
<Assembly: AssemblyFileVersion("3.0.0.0")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("TipTap.Tests")>
