' Holds one curriculum entry of a class, tagged with its Componente. One constructor fills it from
' query values.
Imports TalroZo.InovarProfij

Namespace DALDTOs
Partial Public Class DTODisciplinaECategoriaProfij

    Public Property NomeReduzido As String
    Public Property NomeExtenso As String
    Public Property Categoria As Componente
    Public Property MostraDisciplinaNaPauta As Boolean


    Public Sub New(categoria As Componente, pk_Disciplina As Integer, NomeReduzido As String, fk_Ano As Integer, NomeExtenso As String, Carga As Integer, mostra As Integer)
        Me.Categoria = categoria
        Me.Pk_Disciplina = pk_Disciplina
        Me.NomeReduzido = NomeReduzido
        Me.Fk_Ano = fk_Ano
        Me.NomeExtenso = NomeExtenso
        Me.CargaHoraria = Carga
        ' The Integer flag becomes a Boolean by implicit conversion: 0 gives False and any other
        ' value gives True.
        Me.MostraDisciplinaNaPauta = mostra
    End Sub

End Class
End Namespace
