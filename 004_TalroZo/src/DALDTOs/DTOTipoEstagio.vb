' Holds one internship type row with a key, an integer code and a name, all required by the only
' constructor. CodTipoEstagio is stored in CodTipo.
Namespace DALDTOs
Public Class DTOTipoEstagio
    Public Property PK_TipoEstagio As Integer
    Public Property CodTipo As Integer
    Public Property TipoEstagio As String

    Sub New(PKTipoEstagio As Integer,
               CodTipoEstagio As Integer,
               NomeTipoEstagio As String)
        Me._PK_TipoEstagio = PKTipoEstagio
        Me._CodTipo = CodTipoEstagio
        Me._TipoEstagio = NomeTipoEstagio
    End Sub
End Class
End Namespace
