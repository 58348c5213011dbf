' Lists a turma's data by calling EB009.Listar with every argument passed through and its last two
' flags fixed to True and False.
Imports System.Data
Imports InovarDal
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace EnsinoArtistico.Impressao
    Public Class EB058A
        Public Function Listar(ByVal pkTurma As Integer, ByVal anoLectivo As Integer, ByVal ordemProcesso As Boolean, ByVal diaContagemDN As Integer, ByVal nomeAbreviado As Boolean) As DataTable
            Return (New TalroZo.EnsinoBasico.Impressao.EB009).Listar(pkTurma, anoLectivo, ordemProcesso, diaContagemDN, nomeAbreviado, True, False)
        End Function
    End Class

End Namespace
