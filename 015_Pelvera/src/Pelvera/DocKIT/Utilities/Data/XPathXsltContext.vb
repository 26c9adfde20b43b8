Imports System.Xml.XPath
Imports System.Xml.Xsl

Namespace Pelvera.DocKIT.Utilities.Data
    ''' <summary>
    ''' Context for compiled XPath expressions over service replies: it resolves the namespace
    ''' prefixes added to it, and offers no extra functions or variables.
    ''' </summary>
    Public Class XPathXsltContext
        Inherits XsltContext

        Public Sub New()
            MyBase.New(New NameTable())
        End Sub

        Public Overrides ReadOnly Property Whitespace As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function PreserveWhitespace(node As XPathNavigator) As Boolean
            Return False
        End Function

        Public Overrides Function CompareDocument(baseUri As String, nextbaseUri As String) As Integer
            Return String.CompareOrdinal(baseUri, nextbaseUri)
        End Function

        Public Overrides Function ResolveFunction(prefix As String, name As String, argTypes As XPathResultType()) As IXsltContextFunction
            Return Nothing
        End Function

        Public Overrides Function ResolveVariable(prefix As String, name As String) As IXsltContextVariable
            Return Nothing
        End Function
    End Class
End Namespace
