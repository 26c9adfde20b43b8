' Declares the COM interop view of a task's network settings, exposing only the network name.
Imports TaskScheduler
Imports System.Runtime.InteropServices

Namespace TaskScheduler
    <ComImport()> _
    <Guid("9F7DEA84-C30B-4245-80B6-00E9F646F1B4")> _
    Public Interface INetworkSettings


#Region "property"

        <DispId(1)> _
        Property Name As String

#End Region

    End Interface

End Namespace
