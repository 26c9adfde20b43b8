' Declares the COM interop view of a Task Scheduler action collection, letting .NET code index,
' enumerate and create actions.
Imports TaskScheduler
Imports System.Runtime.InteropServices

Namespace TaskScheduler

    <ComImport()> _
    <Guid("02820E19-7B98-4ED2-B2E8-FDCCCEFF619B")> _
    Public Interface IActionCollection
        Inherits IEnumerable

#Region "property"

        <DispId(0)> _
        Default ReadOnly Property Item(<[In]()> ByVal index As Integer) As <MarshalAs(UnmanagedType.Interface)> IAction

#End Region

#Region "function"

        ''' <summary>
        ''' Dispatch ID -4 is the COM new-enumerator ID, and the custom marshaler wraps the returned
        ''' enumerator so For Each works over the collection.
        ''' </summary>
        <DispId(-4)> _
        Shadows Function GetEnumerator() As <MarshalAs(UnmanagedType.CustomMarshaler, MarshalType:="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> IEnumerator

        ''' <summary>
        ''' Returns the new action as IAction; cast it to IExecAction or IEmailAction to set its
        ''' specific fields.
        ''' </summary>
        <DispId(3)> _
        Function Create(<[In]()> ByVal Type As _TASK_ACTION_TYPE) As <MarshalAs(UnmanagedType.Interface)> IAction

#End Region

    End Interface
End Namespace
