' Builds, for each enrolment, one grade record per curricular subject for the data warehouse load,
' reading term grades, sub-item grades and exam grades from the basic-education database.
' Enrolment keys are processed in groups, each group running one SQL query whose rows are then
' turned into records. Schools flagged by escolaUsaSemestres take their term grades from the
' evaluation API, matched to the class's main periods by composite text keys. Rows for other
' schools, or for classes with no main periods, use the grade columns stored on the enrolment
' line. Results gather in one dictionary keyed by enrolment id that is returned when all groups
' are done.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Web
Imports TalroZo.GLOBAL_
Imports TalroZo.Semestres
Imports Newtonsoft.Json
Imports ServiceStack.OrmLite
Imports SubSonic
Imports InovarDal.SubSonicHelper
Imports System.Data.SqlClient
Imports ServiceStack.Text
Imports InovarDal.BASE

Namespace DataWareHouseV2
Partial Public Class DataWareHouseLoaderV2
#Disable Warning BC42105
#Disable Warning BC42105


#Enable Warning BC42105
#Enable Warning BC42105


    ''' <summary>
    ''' Returns a dictionary from enrolment id to its grade records, one record per row returned for
    ''' that enrolment, either from API evaluations or from the stored term columns. Depends on
    ''' PK_Matriculas, Year, escolaUsaSemestres, _dadosExtraLoader and _mapper being set on the
    ''' instance.
    ''' </summary>
    Private Function DaNotasBasico() As Dictionary(Of Int32, List(Of LoaderHelperDataStructs.Notas))


        Dim utils = New GLOBAL_.UtilService()

        ' Shared across all key groups, so an enrolment appearing in more than one group appends
        ' to the same list.
        Dim Notas As New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.Notas))
        Dim ExameSrv = New EnsinoBasico.ExamesService

        ' Each element of PK_Matriculas is a group of enrolment keys that BuildIN turns into an IN
        ' list, so the SQL and API calls run once per group rather than once per enrolment.
        For Each Keys In PK_Matriculas


            ' One row per enrolment line and subject: inner joins walk enrolment line, shift
            ' offer, curricular offer, curriculum matrix, grade line, class and course, so an
            ' enrolment with no grade line yields no rows. The exam table is left-joined on year,
            ' subject and student, so missing exams still give a row. Null term grades become '0',
            ' null sub-items and positive flags become 0, and missing exam grades become the text
            ' 'empty'. Only classes of the year bound to @Year are kept.
            Dim qmatriculas As String = DB.Select(Matricula.Columns.AlunoPIEF + " as PIEF ",
                                                                Matricula.Columns.Cei + " as CEI ",
                                                                Turma.Columns.Pk_Turma + " as IDTurma ",
                                                                Curso.Fk_NivelEnsinoColumn.QualifiedName + " as IDNivelEnsino ",
                                                                LinhaMatricula.Fk_MatriculaColumn.QualifiedName + " PK_Matricula ",
                                                                Matricula.Fk_AlunoColumn.QualifiedName + " FK_Aluno ",
                                                                Matricula.Fk_TurmaColumn.QualifiedName + " FK_Turma",
                                                                MatrizCurricular.OrdemColumn.QualifiedName + " Ordem ",
                                                                MatrizCurricular.Fk_DisciplinaColumn.QualifiedName + " PK_Disciplina ",
                                                                MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName + " Fk_GrupoOpcaoDisciplinar ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Fk_Alinea1Periodo + ", 0) Alinea1 ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Fk_Alinea2Periodo + ", 0) Alinea2 ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Fk_Alinea3Periodo + ", 0) Alinea3 ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Nota1P + ", '0') Nota1 ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Nota2P + ", '0') Nota2 ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Nota3P + ", '0') Nota3 ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Nota1PPositiva + ", 0) Nota1Positiva ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Nota2PPositiva + ", 0) Nota2Positiva ",
                                                                " isnull(" + LinhaMatriculaNota.Columns.Nota3PPositiva + ", 0) Nota3Positiva ",
                                                                " isnull( " & RegistoExame.Columns.AlunoExterno & " , 0 ) AlunoExterno ",
                                                                " isnull(cast(" + RegistoExame.Columns.NotaExame1Fase + " as varchar(20)), 'empty') NotaExamePrimeiraFase ",
                                                                " isnull(cast(" + RegistoExame.Columns.NotaExame2Fase + " as varchar(20)), 'empty') NotaExameSegundaFase "
                                                               ) _
                                 .From(Matricula.Schema).BuildSqlStatement() & " INNER JOIN  " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & "  = " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " INNER JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & "  ON " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON " & LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN " & DALENSINOBASICO.Tables.Turma & " ON " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN " & DALENSINOBASICO.Tables.Curso & " ON " & MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & Curso.Pk_CursoColumn.QualifiedName & " LEFT JOIN  " & DALENSINOBASICO.Tables.RegistoExame & " ON " & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " =  " & DALENSINOBASICO.RegistoExame.AnoLectivoColumn.QualifiedName & " AND " & DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & DALENSINOBASICO.RegistoExame.Fk_DisciplinaColumn.QualifiedName & " AND " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = " & DALENSINOBASICO.RegistoExame.Fk_AlunoColumn.QualifiedName & " where " & Matricula.Columns.Pk_Matricula & " in " & UtilService.BuildIN(Keys, "") & " and  " & Turma.AnoLectivoColumn.QualifiedName & " = @Year"

            Dim data As DataTable
            ' Me.Year is passed as a parameter; only the key list is concatenated into the SQL
            ' text.
            data = SQL.Q(SubsonicProviderHelpers.Basico, qmatriculas, Parameter("Year", Me.Year))

            ' Distinct students in this group, used to limit the API query to those students.
            Dim alunos As List(Of String) = data.Distinct("FK_Aluno").Select(Function(x) x.ToString).ToList

            ' Stays empty when the school does not use semesters, so the lookup below is empty and
            ' only the stored-column branch is used.
            Dim ListaDasAvaliacoes As New List(Of V3.Avaliacao)
            Dim dicMomentosTurma As New Dictionary(Of Integer, List(Of OrganizacaoPeriodo))

            If escolaUsaSemestres Then

                ' One API call per key group fetches both full evaluations and sub-item
                ' evaluations for the year and all students of the group, avoiding a call per row.
                Dim service = New V3.API("DWH", MilaLia.Core.Shared.AppItem.Inovar)

                ' Aproveitar uma s query para buscar tudo - com isto eu evito andar no For todo em N iteraes SQL. Esta query  muito pesada mas  s uma
                ListaDasAvaliacoes = service.ListarTodasAsAvaliacoes(Me.Year, {TiposDeAvaliacaoAPI.Avaliacao.ToString, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString}.ToList(), alunos).ToList()


                ' Quero todas as turmas, e para essas turmas quero os Momentos Principais
                For Each turmaId In data.Distinct(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma)
                    ' Periods are sorted by start date so index 0 is the earliest; that order
                    ' decides which grade lands in the first, second, third or fourth position of
                    ' the record.
                    Dim momentos = _dadosExtraLoader.GetConfigTurma(turmaId).MomentosPrincipais.OrderBy(Function(x) x.Inicio).ToList()
                    ' Classes without main periods get no entry, which sends their rows to the
                    ' stored-column branch at the check below.
                    If (momentos.Any()) Then
                        dicMomentosTurma(turmaId) = momentos
                    End If
                Next
            End If

            ' Groups evaluations by Turma::Aluno::Momento::Disciplina::Actividade. Probes below
            ' match only when the API's Disciplina field equals the serialized DTODisciplina text
            ' and Actividade equals the evaluation type name. Missing keys return an empty
            ' sequence, not an error.
            Dim lookup As ILookup(Of String, V3.Avaliacao) = ListaDasAvaliacoes.ToLookup(Function(x) String.Join("::", {x.Turma, x.Aluno, x.Momento, x.Disciplina, x.Actividade}))


            For Each RowNota As DataRow In data.Rows

                ' Try with a default keeps a missing or null column from throwing; ids fall back
                ' to 0.
                Dim PKMAT As Int32 = RowNota.Try("PK_Matricula", 0)
                Dim PKALUNO As Int32 = RowNota.Try("FK_Aluno", 0)
                Dim PKTurma As Int32 = RowNota.Try(DALENSINOBASICO.Matricula.Columns.Fk_Turma, 0)
                Dim PKDisciplina As Int32 = RowNota.Try("PK_Disciplina", 0)
                Dim PK_GOD As Int32 = RowNota.Try("Fk_GrupoOpcaoDisciplinar", 0)
                ' Starts from the first-phase exam grade, which is the text 'empty' when no exam
                ' record joined.
                Dim ExamesNota As String = RowNota.Try(Of String)("NotaExamePrimeiraFase", "")

                ' When both phases are numeric the higher wins: first phase "12" and second phase
                ' 14 give "14". If the first phase is not numeric, the value is kept as it is even
                ' when the second phase holds a grade.
                If IsNumeric(ExamesNota) AndAlso IsNumeric(RowNota.Try("NotaExameSegundaFase")) Then

                    ExamesNota = Math.Max(CDbl(ExamesNota), RowNota.Try("NotaExameSegundaFase", 0.0))

                End If

                ' Both conditions are needed: a semester school whose class had no main periods
                ' still falls back to the stored columns.
                If escolaUsaSemestres AndAlso dicMomentosTurma.ContainsKey(PKTurma) Then

                    '############A escola usa semestres! #######################

                    Dim momentosPrincipaisDaTurma = dicMomentosTurma(PKTurma)


                    ' The subject and option-group ids, with 0 as the third argument, serialized
                    ' to JSON, form the subject part of the lookup key; any change in field order
                    ' or formatting of this JSON stops keys from matching.
                    Dim dto As New DTODisciplina(PKDisciplina, PK_GOD, 0)
                    Dim dtoAsJson As String = dto.ToJson()

                    ' The three lists are filled in period order with one entry per period, so
                    ' index i in each refers to the same period.
                    Dim notasPorMomento As New List(Of String)
                    Dim isPositiva As New List(Of Boolean)
                    Dim listaAlineas As New List(Of String)
                    For Each momento In momentosPrincipaisDaTurma
                        Dim momentoAsString = momento.Id.ToString()

                        ' Turma:Aluno:Momento:Disciplina
                        Dim ChaveCompostaQueLigaAulaAAvaliacao = String.Join("::", {PKTurma.ToString, PKALUNO.ToString, momentoAsString, dtoAsJson})
                        ' Same base key with the evaluation type appended; the sub-item key
                        ' differs only in its last part.
                        Dim ChaveCompostaParaNota = String.Join("::", {ChaveCompostaQueLigaAulaAAvaliacao, TiposDeAvaliacaoAPI.Avaliacao.ToString})
                        Dim ChaveCompostaParaAlinea = String.Join("::", {ChaveCompostaQueLigaAulaAAvaliacao, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString})

                        ' Only the first match per key is used; later duplicates from the API are
                        ' ignored.
                        Dim avaliacoes = lookup(ChaveCompostaParaNota).FirstOrDefault()
                        Dim alineas = lookup(ChaveCompostaParaAlinea).FirstOrDefault()

                        If avaliacoes IsNot Nothing Then
                            notasPorMomento.Add(avaliacoes.NotaValor)
                            isPositiva.Add(avaliacoes.NotaPositiva)
                        Else
                            ' A period with no evaluation gets an empty grade and a False positive
                            ' flag, which keeps the indexes aligned.
                            notasPorMomento.Add("")
                            isPositiva.Add(False)
                        End If

                        If alineas IsNot Nothing Then
                            listaAlineas.Add(alineas.NotaValor)
                        Else
                            listaAlineas.Add("")
                        End If
                    Next

                    ' The list is created before the period count is checked, so an enrolment
                    ' whose rows are all skipped still appears with an empty list.
                    If Not Notas.ContainsKey(PKMAT) Then Notas(PKMAT) = New List(Of LoaderHelperDataStructs.Notas)
                    Dim cNota As LoaderHelperDataStructs.Notas = Nothing

                    ' The record constructor has overloads for two, three and four periods; the
                    ' count picks the overload, e.g. a class with two semesters fills only
                    ' positions 0 and 1.
                    If momentosPrincipaisDaTurma.Count = 3 Then
                        cNota = New LoaderHelperDataStructs.Notas(PKMAT, PKDisciplina,
                                                                   notasPorMomento(0), isPositiva(0),
                                                                   notasPorMomento(1), isPositiva(1),
                                                                   notasPorMomento(2), isPositiva(2),
                                                                   ExamesNota,
                                                                   listaAlineas(0), listaAlineas(1), listaAlineas(2),
                                                                   "",
                                                                   "",
                                                                   PK_GOD,
                                                                   RowNota.Try("Ordem", 0),
                                                                   RowNota.Try("IDNivelEnsino", 0), PKTurma)
                    End If
                    If momentosPrincipaisDaTurma.Count = 2 Then
                        cNota = New LoaderHelperDataStructs.Notas(PKMAT, PKDisciplina,
                                                                   notasPorMomento(0), isPositiva(0),
                                                                   notasPorMomento(1), isPositiva(1),
                                                                   ExamesNota,
                                                                   listaAlineas(0), listaAlineas(1),
                                                                   "",
                                                                   "",
                                                                   PK_GOD,
                                                                   RowNota.Try("Ordem", 0),
                                                                   RowNota.Try("IDNivelEnsino", 0), PKTurma)
                    End If
                    ' Four periods map to four grade, flag and sub-item positions in the same
                    ' order.
                    If momentosPrincipaisDaTurma.Count = 4 Then
                        cNota = New LoaderHelperDataStructs.Notas(PKMAT, PKDisciplina,
                                                                   notasPorMomento(0), isPositiva(0),
                                                                   notasPorMomento(1), isPositiva(1),
                                                                   notasPorMomento(2), isPositiva(2),
                                                                   notasPorMomento(3), isPositiva(3),
                                                                   ExamesNota,
                                                                   listaAlineas(0), listaAlineas(1), listaAlineas(2), listaAlineas(3),
                                                                   "",
                                                                   "",
                                                                   PK_GOD,
                                                                   RowNota.Try("Ordem", 0),
                                                                   RowNota.Try("IDNivelEnsino", 0), PKTurma)
                    End If

                    ' Any other period count, such as 1 or 5, leaves cNota as Nothing and the row
                    ' produces no record.
                    If cNota Is Nothing Then Continue For
                    cNota.PK_Turma = PKTurma
                    Notas(PKMAT).Add(cNota)

                Else

                    '############A escola NO usa semestres! #######################
                    Dim Nota1 = RowNota.Try("Nota1")
                    ' Term grades come straight from the query, where isnull already turned
                    ' missing values into '0'.
                    Dim Nota2 = RowNota.Try("Nota2")
                    Dim Nota3 = RowNota.Try("Nota3")
                    ' Positive flags default to False when the value cannot be read as a Boolean.
                    Dim Nota1Positiva = RowNota.Try(Of Boolean)("Nota1Positiva", False)
                    Dim Nota2Positiva = RowNota.Try(Of Boolean)("Nota2Positiva", False)
                    Dim Nota3Positiva = RowNota.Try(Of Boolean)("Nota3Positiva", False)
                    ' Stored sub-item ids, 0 when null, are resolved through _mapper for the
                    ' current year before being stored.
                    Dim Alinea1 = Me._mapper.GetAlinea(RowNota.Try("Alinea1", 0), Me.Year)
                    Dim Alinea2 = Me._mapper.GetAlinea(RowNota.Try("Alinea2", 0), Me.Year)
                    Dim Alinea3 = Me._mapper.GetAlinea(RowNota.Try("Alinea3", 0), Me.Year)

                    If Not Notas.ContainsKey(PKMAT) Then Notas(PKMAT) = New List(Of LoaderHelperDataStructs.Notas)
                    ' Unlike the semester branch, the class id is read from the IDTurma alias and
                    ' the record always uses the three-term overload.
                    Notas(PKMAT).Add(New LoaderHelperDataStructs.Notas(PKMAT, RowNota.Try("PK_Disciplina", 0), Nota1, Nota1Positiva,
                                                           Nota2, Nota2Positiva, Nota3, Nota3Positiva,
                                                           ExamesNota,
                                                           Alinea1, Alinea2, Alinea3,
                                                           "",
                                                           "",
                                                           RowNota.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                                           RowNota.Try("Ordem", 0),
                                                           RowNota.Try("IDNivelEnsino", 0), RowNota.Try("IDTurma", 0)))
                End If


            Next

        Next

        ' Holds every enrolment across all key groups; an enrolment with no query rows has no key
        ' at all.
        Return notas

    End Function

End Class

End Namespace
