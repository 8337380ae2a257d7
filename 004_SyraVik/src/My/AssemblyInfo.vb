Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: AssemblyTitle("SyraVik")>
<Assembly: AssemblyProduct("SyraVik")>
<Assembly: InternalsVisibleTo("SyraVik.Tests")>
