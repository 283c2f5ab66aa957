Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("Device set-up program")>
<Assembly: AssemblyDescription("Finds serial measuring devices, sets them up and shows their readings")>
<Assembly: ComVisible(False)>

' The version is shown in the title bar and in the configuration report.
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>

<Assembly: InternalsVisibleTo("WindowsApplication1.Tests")>
