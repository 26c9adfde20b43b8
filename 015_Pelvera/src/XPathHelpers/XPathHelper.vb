Namespace XPathHelpers
Module XPathHelper
    ''' <summary>
    ''' Gets the value of the <see cref="xpathnavigator"/>. 
    ''' Returns string empty if <see cref="xpathnavigator"/> is nothing
    ''' </summary>
    ''' <param name="navigator"><see cref="xpathnavigator"/> as source</param>
    ''' <returns>returns the value of the xpathnavigator </returns>
    ''' <remarks>this will accept the null also</remarks>
    Friend Function GetNodeValue(navigator As Xml.XPath.XPathNavigator) As String
        If navigator IsNot Nothing Then
            ' For an element node this is the joined text of all descendant text nodes, not only
            ' its direct text.
            Return navigator.Value
        Else
            ' A missing node and an empty node both yield an empty string, so callers cannot tell
            ' them apart.
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Gets the input <see cref="xpathnavigator" /> as source <paramref name="navigator"/> . 
    ''' Throws the <see cref="ArgumentNullException"/> if <see cref="xpathnavigator"/> is nothing
    ''' </summary>
    ''' <param name="navigator"><see cref="xpathnavigator"/> as source</param>
    ''' <param name="paramName">name of the parameter reported in the exception</param>
    ''' <returns>returns the xpathnavigator </returns>
    ''' <exception cref="ArgumentNullException">Throws the <see cref="ArgumentNullException"/> if <see cref="xpathnavigator"/> is nothing</exception>
    ''' <remarks>this will not accept the null</remarks>
    Friend Function EnsureNotNull(navigator As Xml.XPath.XPathNavigator, paramName As String) As Xml.XPath.XPathNavigator
        If navigator Is Nothing Then
            Throw New ArgumentNullException(paramName, ke.frc())
        Else
            ' The same instance is returned, so the check can wrap a lookup inline.
            Return navigator
        End If
    End Function
End Module
End Namespace
