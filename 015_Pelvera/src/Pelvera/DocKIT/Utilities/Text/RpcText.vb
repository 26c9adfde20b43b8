' Turns raw RPC text into usable values: internal field names with encoded characters are decoded,
' and multi-value strings are split while escaped separators are kept inside their value.
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities.Text

    Public Module RpcText
        ''' <summary>The author and editor an item has before its row names them.</summary>
        Public Const RpcGuestUser As String = ""

        ''' <summary>
        ''' Each SPECIAL_CHARS marker is replaced by a single character: the four characters
        ''' starting two after the marker are prefixed with SPECIAL_PATTERN, converted to an integer
        ''' and passed to Chr, and seven characters from the marker are dropped. The next search
        ''' starts after the inserted character. Any failure, such as too few characters or a bad
        ''' number, discards partial work and falls back to XmlConvert.DecodeName on the original
        ''' input, and then to the input itself.
        ''' </summary>
        Public Function GetRpcInternalName(ByVal internalName As String) As String
            Dim result As String = internalName
            Try
                Dim position As Integer = result.IndexOf(ListConstants.SPECIAL_CHARS)
                While position >= 0
                    Dim msa As String = ListConstants.SPECIAL_PATTERN + result.Substring(position + 2, 4)

                    Dim m As String = msa
                    result = result.Substring(0, position) + Chr(CType(m, Integer)) + result.Substring(position + 7)
                    position = result.IndexOf(ListConstants.SPECIAL_CHARS, position + 1)
                End While
            Catch
                Try
                    result = XmlConvert.DecodeName(internalName)
                Catch
                    result = internalName
                End Try
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Splits on VALUE_SEPARATOR, and a piece ending with RPC_ESCAPE is joined to the next
        ''' piece with RPC_SEMICOLONSEPARATOR, so pieces P1 (escaped) and P2 come back as one value
        ''' P1, separator, P2. Values that are empty or whitespace are dropped. A Nothing value
        ''' throws.
        ''' </summary>
        Public Function SplitRpcMultiValueString(ByVal value As String) As String()
            Dim values As String() = value.Split(New String() {ListConstants.VALUE_SEPARATOR}, StringSplitOptions.None)
            Dim valueList As List(Of String) = New List(Of String)()
            Dim jointValue As String = [String].Empty
            For Each val As String In values
                Try
                    If val.EndsWith(ListConstants.RPC_ESCAPE) Then
                        jointValue = jointValue + val + ListConstants.RPC_SEMICOLONSEPARATOR
                    Else
                        jointValue += val
                        If Not [String].IsNullOrEmpty(jointValue.Trim()) Then
                            valueList.Add(jointValue)
                        End If
                        jointValue = [String].Empty
                    End If
                Catch ex As Exception
                    Continue For
                End Try
            Next

            ' remaining values in the jointValue Variable should be added
            If Not [String].IsNullOrEmpty(jointValue.Trim()) Then
                valueList.Add(jointValue)
            End If
            Return valueList.ToArray()
        End Function

    End Module
End Namespace
