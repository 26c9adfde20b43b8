Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("015_Pelvera.Tests")>
