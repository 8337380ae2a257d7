Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: AssemblyTitle("SyraVik")>
<Assembly: AssemblyProduct("SyraVik")>
' The version the update check compares with the server's (frmMain.CheckVersion, "0.1.24").
<Assembly: AssemblyVersion("0.1.24.0")>
<Assembly: InternalsVisibleTo("SyraVik.Tests")>
