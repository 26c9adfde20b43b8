Namespace Pelvera.DocKIT.Utilities
    Public Enum SPBaseType
        UnspecifiedBaseType = -1

        GenericList = 0               '    Generic list (based on either custom list or list template).

        DocumentLibrary = 1           '    Document library (based on Document Library template).
        Unused = 2
        DiscussionBoard = 3           '    Items in this list can have discussion threads.
        Survey = 4
        Issue = 5
    End Enum
End Namespace
