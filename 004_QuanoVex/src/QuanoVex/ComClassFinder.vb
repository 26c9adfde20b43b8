Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace QuanoVex
    ''' <summary>
    ''' There is no COM here: the class created for a CLSID is the class of the program that carries
    ''' that CLSID as its Guid, looked up in the loaded assemblies and then in those beside the
    ''' program. Nothing is returned when no class carries it.
    ''' </summary>
    Module ComClassFinder
        Friend Function GetTypeFromCLSID(ByVal clsid As Guid) As Type
            Dim found As Type = FindClass(AppDomain.CurrentDomain.GetAssemblies(), clsid)
            If found Is Nothing Then
                For Each file As String In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
                    Try
                        found = FindClass({Assembly.LoadFrom(file)}, clsid)
                    Catch ex As Exception
                    End Try
                    If found IsNot Nothing Then Exit For
                Next
            End If
            Return found
        End Function

        Private Function FindClass(ByVal assemblies As Assembly(), ByVal clsid As Guid) As Type
            For Each asm As Assembly In assemblies
                If asm.IsDynamic Then Continue For
                Dim types As Type()
                Try
                    types = asm.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                Catch ex As Exception
                    Continue For
                End Try
                For Each t As Type In types
                    If t.IsClass AndAlso Not t.IsAbstract AndAlso t.IsDefined(GetType(GuidAttribute), False) AndAlso t.GUID = clsid Then Return t
                Next
            Next
            Return Nothing
        End Function
    End Module
End Namespace
