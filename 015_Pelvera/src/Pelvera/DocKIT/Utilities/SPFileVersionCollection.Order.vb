Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' The steps a file runs on its collected versions: ordering them, then filling each
    ''' version's field values, approval status, typed values and metadata from the history.
    ''' </summary>
    Partial Class SPFileVersionCollection

        ''' <summary>Orders the versions by their version number, oldest first.</summary>
        Friend Sub SortVersions()
            InnerList.Sort(New VersionOrder())
        End Sub

        ''' <summary>Reads each field's value history of the file (2003 and 2007 services).</summary>
        Friend Sub SetCurrentVersion()
            PopulateFieldVersionParallel()
        End Sub

        ''' <summary>Gives every version its field values from the history.</summary>
        Friend Sub SetLastVersion()
            PopulateVersionFieldValues()
        End Sub

        ''' <summary>Gives the minor (draft) versions their approval status.</summary>
        Friend Sub LoadMinorVersions()
            PopulateApproveStatuVersion()
        End Sub

        ''' <summary>Turns the boolean, lookup and user values of each version into their display form.</summary>
        Friend Sub LoadVersionDetails()
            PopulateVersionForBooleanField()
            PopulateVersionForLookupField()
            PopulateVersionForUserField()
        End Sub

        ''' <summary>Fills the version metadata (editor, dates, labels) of each version.</summary>
        Friend Sub SetVersionNumbers()
            PopulateVersionMetadata()
        End Sub

        ''' <summary>Orders the versions of a 2007 server and reads their field history.</summary>
        Friend Sub ArrangeVersions()
            SortVersions()
            PopulateFieldVersionNew()
        End Sub

        ''' <summary>Orders the versions of a 2010 or later server and rolls their field history up.</summary>
        Friend Sub OrderVersions()
            SortVersions()
            PopulateFieldVersionByRollUp()
        End Sub

        ''' <summary>Fills the version metadata of a 2010 or later server's versions.</summary>
        Friend Sub NumberVersions()
            PopulateVersionMetadata()
        End Sub

        Private NotInheritable Class VersionOrder
            Implements IComparer
            Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
                Dim a As Version = DirectCast(x, SPFileVersion).ID, b As Version = DirectCast(y, SPFileVersion).ID
                If a Is Nothing Then Return If(b Is Nothing, 0, -1)
                If b Is Nothing Then Return 1
                Return a.CompareTo(b)
            End Function
        End Class

    End Class
End Namespace
