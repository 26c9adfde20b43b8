Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("010_b.Tests")>
