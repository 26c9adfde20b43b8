Imports System.Reflection
Namespace Pelvera.DocKIT.Utilities.Text

    Public Module StringFormat
        ''' <summary>A four-part version number: major.minor.phase.increment.</summary>
        Public Const GeneralVersion As String = "{0}.{1}.{2}.{3}"

        ''' <summary>
        ''' Doubles embedded single quotes and wraps the value in them, so it's becomes 'it''s'.
        ''' Nothing gives an empty quoted string.
        ''' </summary>
        Public Function Quotes(ByVal value As Object) As String
            Return String.Format("'{0}'", If(value Is Nothing, "", value.ToString().Replace("'", "''")))
        End Function

        Public Function DoubleQuotes(ByVal value As Object) As String
            Return String.Format("""{0}""", If(value Is Nothing, "", value.ToString().Replace("""", """""")))
        End Function

        Public Function IsLike(ByVal [String] As String, ByVal Pattern As String) As Boolean
            Return [String] Like Pattern
        End Function

        ''' <summary>
        ''' Returns the text after the first '#'. Without one, IndexOf gives -1 and the whole string
        ''' comes back.
        ''' </summary>
        Public Function IgnoreTag(ByVal value As String) As String
            Return value.Substring(value.IndexOf("#"c) + 1)
        End Function

    End Module


End Namespace
