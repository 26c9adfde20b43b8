Namespace Pelvera.DocKIT.Utilities.NetworkShare
    ''' <summary>
    ''' Separators of account names ("DOMAIN\user"), UNC paths ("\\server\share") and host names.
    ''' </summary>
    Friend Module NetworkSigns
        Friend Const CheckAtSignFound As String = "\"
        Friend Const AtSignFound As String = "\\"
        Friend Const DotSign As String = "."
    End Module
End Namespace
