Imports System.Web.Services.Protocols

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>
    ''' The text the SOAP fault handlers log and pass on: the fault's detail, or its message when
    ''' the fault carries no detail.
    ''' </summary>
    Friend Module SoapFaults
        Friend Function FaultText(fault As SoapException) As String
            Return If(fault.Detail Is Nothing, fault.Message, fault.Detail.InnerText)
        End Function
    End Module
End Namespace
