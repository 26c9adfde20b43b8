' Declares the COM interop view of an action that runs a program, adding its path and command-line
' arguments to IAction.
Imports TaskScheduler
Imports System.Runtime.InteropServices


Namespace TaskScheduler

    <ComImport()> _
    <Guid("4C3D624D-FD6B-49A3-B9B7-09CB3CD3F047")> _
    Public Interface IExecAction
        Inherits IAction

#Region "property"

        <DispId(10)> _
        Property Path As String
        <DispId(11)> _
        Property Arguments As String

#End Region

    End Interface
End Namespace
