' Builds dictionaries that map discipline IDs to abbreviations, either from a course and school
' year or from a class, and defines numeric codes for teaching levels and enrolment states.
Namespace CadernetaDoAluno.Utils
    Public Class InfoCursosEnsinoCaderneta

        Public Function GetDicIDDisciplinaSiglaDisciplinaByCurso(idCurso As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
            Dim cr As New Dictionary(Of Integer, String)
            Dim service As New CadernetaService
            Dim lst = service.FetchListOfDtoDisciplinasByNivelDeEnsinoCurso(anoLectivo, idCurso)
            For Each item In lst
                ' Indexer assignment instead of Add means a repeated IdDisciplina overwrites its
                ' earlier abbreviation rather than throwing, so the last occurrence wins.
                cr(item.IdDisciplina) = item.SiglaDisciplina
            Next
            Return cr
        End Function

        Public Function GetDicIDDisciplinaSiglaDisciplinaByTurma(idTurma As Integer) As Dictionary(Of Integer, String)
            ' Unlike the course version, this dictionary comes straight from TurmasService with no
            ' further processing here.
            Return New TurmasService().DaDicionarioDisciplinasSiglasTurma(idTurma)
        End Function

        Public Enum NiveisDeEnsino
            PreEscolar = 1
            PrimeiroCiclo = 2
            SegundoCiclo = 3
            TerceiroCiclo = 4
            Creche = 22
        End Enum

        Public Enum SituacaoMatricula
            Matriculado = 1
            AnulouMatricula = 2
            Transferido = 3
            ExcluidoPorFaltas = 4
            NaoFrequenta = 5
            AdmitidoAExame = 6
            MudouDeTurma = 7
            Melhoria = 8
            Assistente = 9
        End Enum

    End Class
End Namespace
