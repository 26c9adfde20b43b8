Namespace My
    ' Accessors of the hidden string table of the dialog designers; the table itself is absent, so each returns an empty string.
    Friend NotInheritable Class q
        Friend Shared Function aln() As String
            Return String.Empty
        End Function
        Friend Shared Function ani() As String
            Return String.Empty
        End Function
        Friend Shared Function aom() As String
            Return String.Empty
        End Function
        Friend Shared Function aon() As String
            Return String.Empty
        End Function
        Friend Shared Function aou() As String
            Return String.Empty
        End Function
        Friend Shared Function apq() As String
            Return String.Empty
        End Function
        Friend Shared Function apr() As String
            Return String.Empty
        End Function
        Friend Shared Function aps() As String
            Return String.Empty
        End Function
        Friend Shared Function apt() As String
            Return String.Empty
        End Function
        Friend Shared Function apu() As String
            Return String.Empty
        End Function
        Friend Shared Function apv() As String
            Return String.Empty
        End Function
        Friend Shared Function apw() As String
            Return String.Empty
        End Function
        Friend Shared Function apx() As String
            Return String.Empty
        End Function
        Friend Shared Function apy() As String
            Return String.Empty
        End Function
        Friend Shared Function apz() As String
            Return String.Empty
        End Function
        Friend Shared Function aqa() As String
            Return String.Empty
        End Function
        Friend Shared Function aur() As String
            Return String.Empty
        End Function
        Friend Shared Function aut() As String
            Return String.Empty
        End Function
        Friend Shared Function auu() As String
            Return String.Empty
        End Function
        Friend Shared Function avs() As String
            Return String.Empty
        End Function
        Friend Shared Function awm() As String
            Return String.Empty
        End Function
        Friend Shared Function ayr() As String
            Return String.Empty
        End Function
        Friend Shared Function ays() As String
            Return String.Empty
        End Function
        Friend Shared Function bap() As String
            Return String.Empty
        End Function
        Friend Shared Function bfc() As String
            Return String.Empty
        End Function
        Friend Shared Function blc() As String
            Return String.Empty
        End Function
        Friend Shared Function bld() As String
            Return String.Empty
        End Function
        Friend Shared Function ble() As String
            Return String.Empty
        End Function
        Friend Shared Function blf() As String
            Return String.Empty
        End Function
        Friend Shared Function blg() As String
            Return String.Empty
        End Function
        Friend Shared Function blh() As String
            Return String.Empty
        End Function
        Friend Shared Function bli() As String
            Return String.Empty
        End Function
        Friend Shared Function blj() As String
            Return String.Empty
        End Function
        Friend Shared Function blk() As String
            Return String.Empty
        End Function
        Friend Shared Function bll() As String
            Return String.Empty
        End Function
        Friend Shared Function blm() As String
            Return String.Empty
        End Function
        Friend Shared Function bln() As String
            Return String.Empty
        End Function
        Friend Shared Function blo() As String
            Return String.Empty
        End Function
        Friend Shared Function blp() As String
            Return String.Empty
        End Function
        Friend Shared Function blq() As String
            Return String.Empty
        End Function
        Friend Shared Function blr() As String
            Return String.Empty
        End Function
        Friend Shared Function bls() As String
            Return String.Empty
        End Function
        Friend Shared Function blt() As String
            Return String.Empty
        End Function
        Friend Shared Function blu() As String
            Return String.Empty
        End Function
        Friend Shared Function blv() As String
            Return String.Empty
        End Function
        Friend Shared Function blw() As String
            Return String.Empty
        End Function
        Friend Shared Function blx() As String
            Return String.Empty
        End Function
        Friend Shared Function bly() As String
            Return String.Empty
        End Function
        Friend Shared Function blz() As String
            Return String.Empty
        End Function
        Friend Shared Function bma() As String
            Return String.Empty
        End Function
        Friend Shared Function bmb() As String
            Return String.Empty
        End Function
        Friend Shared Function bqv() As String
            Return String.Empty
        End Function
        Friend Shared Function qc() As String
            Return String.Empty
        End Function
        Friend Shared Function vi() As String
            Return String.Empty
        End Function
        Friend Shared Function xp() As String
            Return String.Empty
        End Function
        Friend Shared Function xw() As String
            Return String.Empty
        End Function
        Friend Shared Function xz() As String
            Return String.Empty
        End Function
        Friend Shared Function zh() As String
            Return String.Empty
        End Function
        Friend Shared Function zr() As String
            Return String.Empty
        End Function
    End Class
End Namespace
