Imports MilaLia.Core.Shared
Imports ServiceStack.Text

Namespace Semestres
    ''' <summary>
    ''' The descriptive syntheses of a student's subject at the assessment moments of a class that
    ''' uses semesters: V3 descriptive assessments of activity SinteseDescritiva (2), by moment, as the
    ''' semester sheets (ImpressaoAvaliacoesHelper) and the migration (MigradorDeAvaliacoes) read and
    ''' write them; the enrolment's own text is preferred to one that names no enrolment.
    ''' </summary>
    Public Class AvaliacaoSintesesService

        Private Shared ReadOnly Actividade As String = CInt(TiposDeAvaliacaoAPI.SinteseDescritiva).ToString

        Private Shared Function Api(user As String, ip As String) As MilaLia.Avaliacoes.V3.API
            Return New MilaLia.Avaliacoes.V3.API(InovarDal.Utils.UtilService.BuildBySubSonic(user, ip, 255), AppItem.Inovar)
        End Function

        ''' <summary>The synthesis text by moment, for the moments that have one.</summary>
        Public Shared Function GetSintesesDescritivaByMomentos(idMatricula As Integer, idDisciplina As Integer, idsMomentos As List(Of Integer), idGrupo As Integer,
                                                               idTipoDisciplina As Integer, anoLetivo As Integer, Optional user As String = "", Optional ip As String = "") As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
            If matricula.IsNew OrElse idsMomentos Is Nothing OrElse idsMomentos.Count = 0 Then Return res
            Dim disciplina = New DTODisciplina(idDisciplina, idGrupo, idTipoDisciplina).ToJson
            Dim lista = Api(user, ip).ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(matricula.Fk_Turma.ToString, matricula.Fk_Aluno.ToString, disciplina,
                                                                                          idsMomentos.Select(Function(x) x.ToString), anoLetivo, Actividade)
            For Each idMomento In idsMomentos
                Dim doMomento = lista.Where(Function(x) x.Momento = idMomento.ToString).ToList
                Dim av = If(doMomento.FirstOrDefault(Function(x) x.Matricula = idMatricula.ToString),
                            doMomento.FirstOrDefault(Function(x) String.IsNullOrWhiteSpace(x.Matricula)))
                If av IsNot Nothing Then res(idMomento) = If(av.Descricao, "")
            Next
            Return res
        End Function

        ''' <summary>The synthesis text at one moment; "" when there is none.</summary>
        Public Shared Function GetSintesesDescritiva(idMatricula As Integer, idDisciplina As Integer, idMomento As Integer, idGrupo As Integer, idTipoDisciplina As Integer,
                                                     anoLetivo As Integer, user As String, ip As String) As String
            Dim res = GetSintesesDescritivaByMomentos(idMatricula, idDisciplina, New List(Of Integer) From {idMomento}, idGrupo, idTipoDisciplina, anoLetivo, user, ip)
            Return If(res.ContainsKey(idMomento), res(idMomento), "")
        End Function

        ''' <summary>Writes the synthesis text of the enrolment at one moment, in place of the one it had.</summary>
        Public Shared Sub SaveSintesesDescritiva(idMatricula As Integer, idDisciplina As Integer, idMomento As Integer, idGrupo As Integer, idTipoDisciplina As Integer,
                                                 anoLetivo As Integer, texto As String, user As String, ip As String)
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
            If matricula.IsNew Then Exit Sub
            Dim av As New MilaLia.Avaliacoes.V3.AvaliacaoDescritiva() With {
                .Aluno = matricula.Fk_Aluno.ToString, .Matricula = idMatricula.ToString, .Turma = matricula.Fk_Turma.ToString,
                .Ano = matricula.Fk_Nivel.ToString, .AnoLectivo = anoLetivo, .Disciplina = New DTODisciplina(idDisciplina, idGrupo, idTipoDisciplina).ToJson,
                .Momento = idMomento.ToString, .Actividade = Actividade, .Professor = "", .Descricao = If(texto, "")}
            Api(user, ip).GravarAvaliacaoDescritiva(av, True)
        End Sub

    End Class
End Namespace
