Imports System.Text

Namespace Pelvera.DocKIT.Utilities.Text

    ''' <summary>
    ''' The helpers escape text for SQL LIKE patterns by wrapping wildcard characters in brackets.
    ''' As in any VB module, they are callable without qualifying the module name.
    ''' </summary>
    Public Module SqlText
        ''' <summary>
        ''' Doubles single quotes and wraps * and % in brackets so they match literally, so "50%"
        ''' becomes "50[%]". A Nothing query throws inside the loop, and the fallback then returns
        ''' an empty string.
        ''' </summary>
        Public Function EscapeWildcard(ByVal query As String) As String
            Dim builder As StringBuilder = New StringBuilder()
            Try
                ' Each character is copied once, so the result is at least as long as the input.
                ' For example, "a'b*" becomes "a''b[*]".
                For Each [ch] As Char In query
                    Select Case [ch]
                        ' An opening bracket would start a character class, so it is itself
                        ' bracketed as "[[]".
                        Case "["c
                            builder.Append(CStr("[[]"))
                            Exit Select
                        ' A closing bracket is written back as is. Only the opening bracket gets
                        ' wrapped.
                        Case "]"c
                            builder.Append(CStr("]"))
                            Exit Select
                        Case "'"c
                            builder.Append(CStr("''"))
                            Exit Select
                        Case "*"c
                            builder.Append("[*]")
                            Exit Select
                        Case "%"c
                            builder.Append("[%]")
                            Exit Select
                        Case Else

                            builder.Append([ch])
                            Exit Select
                    End Select
                    Continue For
                Next
            Catch
                ' Only an exception reaches here. StringBuilder built from Nothing is empty, which
                ' yields the empty result.
                builder = New StringBuilder(query)
            End Try
            Return builder.ToString()
        End Function

        ''' <summary>
        ''' Same as EscapeWildcard, except that single quotes are left untouched.
        ''' </summary>
        Public Function EscapeWildcardUnquoted(ByVal query As String) As String
            Dim builder As StringBuilder = New StringBuilder()
            Try
                For Each [ch] As Char In query
                    Select Case [ch]
                        Case "["c
                            builder.Append(CStr("[[]"))
                            Exit Select
                        Case "]"c
                            builder.Append(CStr("]"))
                            Exit Select
                        Case "*"c
                            builder.Append("[*]")
                            Exit Select
                        Case "%"c
                            builder.Append("[%]")
                            Exit Select
                        Case Else

                            builder.Append([ch])
                            Exit Select
                    End Select
                    Continue For
                Next
            Catch
                ' As in EscapeWildcard, the fallback builds from the original query, and a Nothing
                ' query ends up as an empty string.
                builder = New StringBuilder(query)
            End Try
            Return builder.ToString()
        End Function
    End Module
End Namespace
