Namespace DALDTOs
''' <summary>
''' DTO para representar a informação respectiva ao processo de ensino e aprendizagem 
''' visa representar o que aconteceu num ano escolar
''' </summary>
''' <remarks></remarks>
Public Class DTOHabilitacoesAnos

    ''' <summary>
    ''' IDFk de uma disciplina/componente/categoria/curso
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IDHabilitacao As Integer
    ''' <summary>
    ''' Kept as text because it may hold "--" or be empty besides a number; the averages in
    ''' DTOHabilitacaoProfij skip those.
    ''' </summary>
    Public Property Nota As String
    Public Property NotaDescricao As String
    Public Property NotaPositiva As Boolean
    Public Property IDAnoEscolar As Integer
    Public Property CargaHoraria As Integer

    Sub New(idHabilitacao As Integer, idAnoEscolar As Integer, cargaHoraria As Integer, nota As String, notaDescricao As String, notaPositiva As Boolean)
        Me.IDHabilitacao = idHabilitacao
        Me.IDAnoEscolar = idAnoEscolar
        Me.CargaHoraria = cargaHoraria
        Me.Nota = nota
        Me.NotaDescricao = notaDescricao
        Me.NotaPositiva = notaPositiva
    End Sub

    ''' <summary>
    ''' Placeholder with zero hours and an empty grade, so the yearly averages neither count nor add
    ''' it.
    ''' </summary>
    Public Shared Function GetDummie() As DTOHabilitacoesAnos
        Return New DTOHabilitacoesAnos(0, 0, 0, "", "", False)
    End Function

End Class
End Namespace
