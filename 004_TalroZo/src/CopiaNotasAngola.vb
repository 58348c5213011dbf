' Copies one enrolment's Angola-style grades onto another enrolment. It loads both enrolments and
' their classes, reads the origin pupil's assessed subjects for the origin class's school year,
' and builds a single evaluation object. For each subject it fills that object, then changes only
' the moment-specific fields and saves it three times, once for each of moments 1, 2 and 3. All
' saves go through one API instance, built once for the Profissional application.
Imports Milalia.Core
Imports Milalia.Avaliacoes
Imports ServiceStack.Text

Public Class CopiaNotasAngola

    Sub New()

    End Sub

    ''' <summary>
    ''' Returns True once every subject has been written. An exception from loading or saving
    ''' propagates out of the method. If the pupil has no subjects, nothing is saved and True is
    ''' still returned.
    ''' </summary>
    Public Function CopiaNotas(ByVal pkMatriculaOrigem As Integer, ByVal pkMatriculaDestino As Integer) As Boolean
        Dim API As V3.API = New V3.API(EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), MilaLia.Core.Shared.AppItem.Profissional)
        Dim Old_Matricula As New InovarDAL.DALENSINOBASICO.Matricula(pkMatriculaOrigem)
        Dim Old_Turma As New InovarDAL.DALENSINOBASICO.Turma(Old_Matricula.Fk_Turma)
        Dim New_Matricula As New InovarDAL.DALENSINOBASICO.Matricula(pkMatriculaDestino)
        Dim New_Turma As New InovarDAL.DALENSINOBASICO.Turma(New_Matricula.Fk_Turma)
        Dim ICopiaAngola As New TalroZo.Angola.AvaliacaoPorAluno
        ' Subjects are looked up by the origin class's school year, not the destination's, so the
        ' grades read are those recorded under the old enrolment.
        Dim Old_Aluno As Angola.AlunoAvaliar = ICopiaAngola.GetAluno(Old_Matricula.Fk_Aluno, Old_Turma.AnoLectivo)

        For Each Disciplina As Angola.DisciplinaAvaliar In Old_Aluno.Disciplinas

            ' One object is reused for all three moments of a subject. Fields not reassigned below
            ' carry over from one save to the next.
            Dim Temp As New V3.Avaliacao

            Temp.Aluno = Old_Matricula.Fk_Aluno
            Temp.Ano = New_Matricula.Fk_Nivel
            Temp.AnoLectivo = New_Turma.AnoLectivo
            Temp.Disciplina = Disciplina.DisciplinaId
            Temp.Turma = New_Turma.Pk_Turma
            ' No teacher is attached to the copied grades; 0 is written as the teacher value.
            Temp.Professor = 0
            Temp.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Profissional
            ' Student comes from the origin, while enrolment key, year level, school year and
            ' class come from the destination.
            Temp.Matricula = New_Matricula.Pk_Matricula.ToString()

            ' The activity details are stored as JSON text. For moments 1 and 2 they carry only
            ' MAC, CPP and the subject-group id.
            Temp.Actividade = (New Angola.Avaliacao.ActividadeParaAvaliacao With {.MAC = Disciplina.MAC1, .CPP = Disciplina.CPP1, .GrupoOpcaoDisciplinarId = Disciplina.GrupoId}).ToJson()
            Temp.NotaValor = Disciplina.CT1
            Temp.NotaDescricao = Disciplina.CT1
            Temp.Momento = "1"
            ' Id is set back to 0 before every save, so each moment goes out with the same Id
            ' whatever the previous save left on the shared object.
            Temp.Id = 0

            API.GravarAvaliacao(Temp)
            '-----------------------------
            Temp.Actividade = (New Angola.Avaliacao.ActividadeParaAvaliacao With {.MAC = Disciplina.MAC2, .CPP = Disciplina.CPP2, .GrupoOpcaoDisciplinarId = Disciplina.GrupoId}).ToJson()
            Temp.NotaValor = Disciplina.CT2
            Temp.NotaDescricao = Disciplina.CT2
            Temp.Momento = "2"
            Temp.Id = 0

            API.GravarAvaliacao(Temp)


            '--------------------------------

            Temp.Actividade = (New Angola.Avaliacao.ActividadeParaAvaliacao With {.MAC = Disciplina.MAC3, .CPP = Disciplina.CPP3, .CAP = Disciplina.CAP3, .CPE = Disciplina.CPE3, .CF = Disciplina.CF3, .GrupoOpcaoDisciplinarId = Disciplina.GrupoId}).ToJson()
            ' Moment 3 is the only one whose JSON also carries CAP, CPE and CF besides MAC and
            ' CPP.
            Temp.NotaValor = Disciplina.CT3
            Temp.NotaDescricao = Disciplina.CT3
            Temp.Momento = "3"
            Temp.Id = 0

            API.GravarAvaliacao(Temp)
        Next

        Return True

    End Function
End Class
