' Stand-in for the maker's library CRFrameWork (not available): only the enumeration
' CRTipos.CRModeloBD that Pack2.SvcPack900.vb compares with mClasseBD. Its values are the project's database
' class codes, as the literal twin Pack2.SvcPack800.vb shows (mClasseBD = 1 for the tablespace prompt,
' "mClasseBD = 1 Or mClasseBD = 3 Or mClasseBD = 4" for the DELETE rewrite).
Namespace CRFrameWork

    Public Class CRTipos

        Public Enum CRModeloBD
            CRORACLE = 1
            CRPOSTGRE = 3
            CRMARIADB = 4
        End Enum

    End Class

End Namespace
