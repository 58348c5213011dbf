Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class TurmaWebService

        ''' <summary>
        ''' The FCT marks of the class's students. With ListaVaziaTodos (as every caller passes) an empty list of
        ''' students gives every student of the class, as the three-argument overload; without it, an empty list
        ''' gives none.
        ''' </summary>
        Public Function DaListaAlunosParaAvaliacaoFCT(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal Alunos As List(Of Integer), ByVal ListaVaziaTodos As Boolean) As List(Of DTOAlunoParaAvaliacaoFCT)
            If Not ListaVaziaTodos AndAlso (Alunos Is Nothing OrElse Alunos.Count = 0) Then Return New List(Of DTOAlunoParaAvaliacaoFCT)
            Return DaListaAlunosParaAvaliacaoFCT(IDTurma, IDEscola, Alunos)
        End Function

    End Class
End Namespace
