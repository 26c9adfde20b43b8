Imports System.Runtime.InteropServices

Namespace Pelvera.DocKIT.Utilities.FileSystem.NtfsPropsOleStorage
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    <ComVisibleAttribute(False)> _
    Public Structure StatPropStg
        <MarshalAs(UnmanagedType.LPWStr)> Friend PropName As String
        Friend PropID As Integer
        Friend VariantType As Short

        Public ReadOnly Property Type() As System.Runtime.InteropServices.VarEnum
            Get
                ' The cast only relabels the number, so unknown type codes pass through unchanged.
                Return CType(VariantType, VarEnum)
            End Get
        End Property

        ''' <summary>
        ''' Gets the P name.
        ''' </summary>
        ''' <value>The name of the P property.</value>
        Public ReadOnly Property Name() As String
            Get
                ' An unnamed property gets a name built from its numeric id, so distinct ids still
                ' give distinct names.
                If (PropName Is Nothing) Then
                    Return f.hx.cyx() & PropID
                Else
                    Return PropName
                End If
            End Get
        End Property


        ''' <summary>
        ''' Determines whether the specified Object is equal to the current Object.
        ''' </summary>
        ''' <param name="objA">The Object to compare with the current Object. </param>
        ''' <returns>
        ''' <c>true</c> if the specified Object is equal to the current Object; otherwise, <c>false</c>.
        ''' </returns>
        Public Overloads Overrides Function Equals(ByVal objA As Object) As Boolean
            ' Equality rests on the upper-cased name, so names differing only in case
            ' compare equal.
            If Not TypeOf objA Is StatPropStg Then Return False
            Return String.Equals(CType(objA, StatPropStg).Name.ToUpper, Name.ToUpper)
        End Function

        ''' <summary>
        ''' Serves as a hash function for a particular type. <see cref="M:System.Object.GetHashCode"></see> is suitable for use in hashing algorithms and data structures like a hash table.
        ''' </summary>
        ''' <returns>
        ''' A hash code for the current Object.
        ''' </returns>
        Public Overloads Overrides Function GetHashCode() As Integer
            ' Uses the same fallback as Name, so the hash always follows the displayed name.
            If (PropName Is Nothing) Then
                Return (f.hx.cyx() & PropID).ToUpper.GetHashCode
            Else
                ' ToUpper uses the current culture.
                Return (PropName.ToUpper.GetHashCode)
            End If
        End Function
    End Structure
End Namespace
