Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("016_Licensing.Tests")>
