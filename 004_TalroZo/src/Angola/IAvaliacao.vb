' Contracts for evaluation grids. The generic interface lists and saves rows of type T by turmaId,
' disciplinaId and grupoOpcaoDisciplinarId. Listing also takes turno, and saving also takes
' professorId. It inherits the non-generic interface, so every implementer must also supply
' GetDisciplinaAvaliar.
Imports MilaLia.Avaliacoes.V3

Namespace Angola
    Public Interface IAvaliacao(Of T)
        Inherits IAvaliacao

        Function Listar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of T)
        Function ListarComFaltas(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of T)
        ''' <summary>
        ''' Both save methods receive the acting user and ip with the rows. GravarQualitativo also
        ''' takes idEscola, idMatriz and idAno.
        ''' </summary>
        Sub Gravar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer,
			   avaliacoes As IEnumerable(Of T), user As String, ip As String)

        Sub GravarQualitativo(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of T), user As String, ip As String, idEscola As Integer, idMatriz As Integer, idAno As Integer)

    End Interface

    Public Interface IAvaliacao
        ''' <summary>
        ''' Takes three Avaliacao objects and three DataTables in matching positions, plus the
        ''' enrolment, subject and group ids and two labels, and returns one DisciplinaAvaliar.
        ''' </summary>
        Function GetDisciplinaAvaliar(av1 As MilaLia.Avaliacoes.V3.Avaliacao, av2 As MilaLia.Avaliacoes.V3.Avaliacao, av3 As MilaLia.Avaliacoes.V3.Avaliacao,
                         dtFaltas1 As DataTable, dtFaltas2 As DataTable, dtFaltas3 As DataTable,
                         idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer,
                          disciplina As String, componente As String) As DisciplinaAvaliar

    End Interface

End Namespace
