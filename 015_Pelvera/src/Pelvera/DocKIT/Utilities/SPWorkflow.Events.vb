Namespace Pelvera.DocKIT.Utilities

    ''' <summary>The log sources and messages of the workflow classes, read there as [Enum].EventSource and [Enum].EventMessage.</summary>
    Friend Class WorkflowEventNames
        Friend NotInheritable Class EventSource
            Public Const SPWorkflow As String = "SPWorkflow"
            Public Const SPWorkflowCollection As String = "SPWorkflowCollection"
            Public Const SPWorkflowManager As String = "SPWorkflowManager"
        End Class
        Friend NotInheritable Class EventMessage
            Public Const ExceptionOccur As String = "An exception occurred"
            Public Const SPWorkflowConstructorIncorrectDateFormat As String = "The workflow date has an incorrect format"
            Public Const WorkflowInitiationException As String = "Reading the workflow associations failed"
            Public Const WorkflowItemInitiationException As String = "Starting the workflow on the item failed"
            Public Const WorkflowIterationException As String = "Reading the workflow instances failed"
            Public Const WorkflowStartException As String = "Starting the workflow failed"
        End Class
    End Class

    Partial Class SPWorkflow
        Private Class [Enum] : Inherits WorkflowEventNames
        End Class

        ''' <summary>A workflow association of a list, read from its template node alone.</summary>
        Public Sub New(ByVal associationNode As System.Xml.XmlNode)
            Me._xmlData = associationNode
        End Sub

        ''' <summary>
        ''' The id of the workflow template the association is built on (the BaseId of its
        ''' WorkflowTemplateIdSet), or an empty string without an association node.
        ''' </summary>
        Public ReadOnly Property BaseId As String
            Get
                Dim idSet As System.Xml.XmlNode = _xmlData?.SelectSingleNode("*[local-name()='WorkflowTemplateIdSet']")
                Return If(idSet?.Attributes("BaseId")?.Value, String.Empty)
            End Get
        End Property
    End Class

    Partial Class SPWorkflowCollection
        Private Class [Enum] : Inherits WorkflowEventNames
        End Class
    End Class

    Partial Class SPWorkflowManager
        Private Class [Enum] : Inherits WorkflowEventNames
        End Class
    End Class

End Namespace
