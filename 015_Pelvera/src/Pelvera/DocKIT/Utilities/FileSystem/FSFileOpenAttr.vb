' Integer constants for opening structured storage: Format values go in the format argument, and
' Type flags are OR-ed into the mode argument, as FSFile.Open does.
Imports Microsoft.VisualBasic

Namespace Pelvera.DocKIT.Utilities.FileSystem
Public Class FSFileOpenAttr
    Enum Format
        STORAGE = 0
        FILE = 3
        ANY = 4
        DOCFILE = 5
    End Enum

    Enum Type
        ''' <summary>
        ''' Direct, Read and FailIfThere are zero, so OR-ing them adds nothing, and they only count
        ''' as the default when their group's other flags are absent.
        ''' </summary>
        Direct = &H0
        Transacted = &H10000
        Simple = &H8000000

        Read = &H0
        Write = &H1
        ReadWrite = &H2

        ShareDenyNone = &H40
        ShareDenyRead = &H30
        ShareDenyWrite = &H20
        ShareExclusive = &H10
        Priority = &H40000

        DeleteOnRelease = &H4000000

        NoScratch = &H100000
        Create = &H1000
        Convert = &H20000
        FailIfThere = &H0
        NoSnapshot = &H200000
        DirectSWMR = &H400000
    End Enum


End Class
End Namespace
