Namespace DALDTOs
    Public Class DTONotasDisciplinaEscolhidasEstatistica
        Public Property Fk_Disciplina As Integer
        Public Property Disciplina As String
        ''' <summary>
        ''' Keys are grade values, and True marks a grade the user selected for the statistics of
        ''' this subject.
        ''' </summary>
        Public Property DicNotas As Dictionary(Of String, Boolean)

        ''' <summary>
        ''' *****************************************************************************
        ''' Classe para representação dos dados submetidos pelo utilizador no ecran de estatísticas 
        ''' nesta classe está o código da disciplina e as notas que para cada disciplina o utilizador seleccionou para mostrar as estatísticas
        ''' *****************************************************************************
        ''' </summary>
        ''' <param name="idDisciplina"></param>
        ''' <param name="dic"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal idDisciplina As Integer, ByVal nomeDisciplina As String, ByVal dic As Dictionary(Of String, Boolean))
            Me.Fk_Disciplina = idDisciplina
            Me.Disciplina = nomeDisciplina
            ' The dictionary is kept by reference and not copied, so later changes by the caller
            ' show here, and Nothing is stored as given.
            Me.DicNotas = dic
        End Sub
    End Class

End Namespace
