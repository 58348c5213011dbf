' Builds the string lists for selection controls. Domain lists are chosen by school year,
' qualitative mentions are a fixed list, and a student's subjects for a year come from the
' database. Each list begins with a placeholder entry. The subject list runs a query through the
' basic-education data layer. When a vocational subsystem exists, it merges the rows of a second,
' raw SQL query, then removes duplicates and sorts the names.
Imports MilaLia.Core
Imports InovarDal

Public Class RegistoParticipacaoService

    ''' <summary>
    ''' Placeholder that heads both domain lists, so a caller can compare the selected item against
    ''' it to detect "nothing chosen".
    ''' </summary>
    Public Const SelecionarDominio As String = "(Selecionar domínio)"
    Public Const DominioOutro As String = "Outro"

    ''' <summary>
    ''' Placeholder for the mention and subject lists. It differs in text from SelecionarDominio.
    ''' </summary>
    Private Const Selecionar As String = "<Selecionar>"

    ''' <summary>
    ''' The year picks the catalogue: 2024 or any earlier year yields the placeholder plus 17
    ''' domains, and 2025 or later yields the placeholder plus 8 domains.
    ''' </summary>
    Public Shared Function GetDominios(anoLetivo As Integer) As List(Of String)
        If anoLetivo < 2025 Then
            Return GetDominiosAte2024()
        Else
            Return GetDominiossAPartir2025()
        End If
    End Function

    ''' <summary>
    ''' Each call builds a new list, so a caller can change what it gets without affecting other
    ''' callers.
    ''' </summary>
    Private Shared Function GetDominiosAte2024() As List(Of String)
        Return New List(Of String)() From {
            SelecionarDominio,
            "Direitos Humanos",
            "Igualdade de Género",
            "Interculturalidade",
            "Desenvolvimento Sustentável",
            "Educação Ambiental",
            "Saúde",
            "Sexualidade",
            "Media",
            "Instituições e Participação Democrática",
            "Literacia Financeira e Educação para o Consumo",
            "Segurança Rodoviária",
            "Risco",
            "Empreendedorismo",
            "Mundo do Trabalho",
            "Segurança, Defesa e Paz",
            "Bem-estar Animal",
            "Voluntariado"
        }
    End Function

    Private Shared Function GetDominiossAPartir2025() As List(Of String)
        Return New List(Of String)() From {
            SelecionarDominio,
            "Direitos Humanos",
            "Democracia e Instituições Políticas",
            "Desenvolvimento Sustentável",
            "Literacia Financeira e Empreendedorismo",
            "Pluralismo e Diversidade Cultural",
            "Media",
            "Saúde",
            "Risco e Segurança Rodoviária"
        }
    End Function

    ''' <summary>
    ''' Order runs from the placeholder through the mentions in ascending order, as written.
    ''' </summary>
    Public Shared Function GetMencoesQualitativas() As List(Of String)
        Return New List(Of String)() From {
            Selecionar,
            "Suficiente",
            "Bom",
            "Muito Bom"
        }
    End Function

    ''' <summary>
    ''' Returns the placeholder plus each distinct subject name the student is enrolled in for the
    ''' given year. The result is sorted alphabetically at the end, so the curricular order from the
    ''' queries is lost.
    ''' </summary>
    Public Shared Function GetDisciplinas(idAluno As Integer, anoLetivo As Integer) As List(Of String)
        ' Walks from subject through curricular matrix, offer, shift and enrolment line to
        ' enrolment and class. It filters on student, class year and an enrolment status other
        ' than 7. The left join selects no columns, and only column 0 is read later.
        Dim dtDisciplinas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso).From(DALENSINOBASICO.MatrizCurricular.Schema).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        ' The vocational subsystem has its own database and schema, so its subjects need a
        ' separate query.
        If SubSistema.TemProfissional(False) Then
            ' Unlike the first query, this one has no enrolment-status filter. Grouping by
            ' enrolment line can return the same name several times, and Distinct removes those
            ' repeats below.
            Const querySql As String = "
                SELECT
                    C_Disciplina.NomeExtenso
                FROM C_Disciplina
                INNER JOIN C_MatrizCurricular
                    ON C_Disciplina.PK_Disciplina = C_MatrizCurricular.FK_Disciplina
                INNER JOIN C_DistribuicaoCurricular
                    ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular
                INNER JOIN M_OfertaCurricular
                    ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular
                INNER JOIN M_Turma
                    ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma
                INNER JOIN M_OfertaTurno
                    ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular
                INNER JOIN M_LinhaMatricula
                    ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno
                INNER JOIN M_Matricula
                    ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula
                WHERE
                    M_Matricula.FK_Aluno = @idAluno AND
                    M_Turma.AnoLectivo = @anoLetivo AND
                    C_Disciplina.Pk_Disciplina > 1 -- Ignora a disciplina '( Nenhuma )'
                GROUP BY
                    M_LinhaMatricula.PK_LinhaMatricula,
                    C_Disciplina.NomeExtenso,
                    C_MatrizCurricular.Ordem,
                    M_OfertaCurricular.PK_OfertaCurricular,
                    M_OfertaTurno.PK_OfertaTurno
                ORDER BY
                    C_MatrizCurricular.Ordem
            "

            ' Values are passed as named parameters @idAluno and @anoLetivo rather than spliced
            ' into the SQL text.
            Dim dtDisciplinasProfissional As DataTable = SQL.Q(
                SubSistema.Profissional,
                querySql,
                SQL.Parameter("idAluno", idAluno),
                SQL.Parameter("anoLetivo", anoLetivo)
            )
            ' Appends the vocational rows into the first table so that a single loop reads both;
            ' only the first column of each row is used.
            dtDisciplinas.Merge(dtDisciplinasProfissional, False)
        End If

        ' The placeholder is added before the sort, so it is ordered together with the subject
        ' names.
        Dim disciplinas = New List(Of String) From {Selecionar}
        For Each r As DataRow In dtDisciplinas.Rows
            ' A DBNull name would make CStr throw here.
            disciplinas.Add(CStr(r(0)))
        Next

        ' Example: "Matemática" from both queries plus two vocational enrolment lines collapses to
        ' a single entry.
        Return disciplinas.Distinct().OrderBy(Function(x) x).ToList()
    End Function

End Class
