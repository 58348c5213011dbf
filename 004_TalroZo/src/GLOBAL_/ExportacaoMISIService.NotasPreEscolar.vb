' Builds the pre-school classification data for a MISI export: for one period and school year, it
' returns every enrolment's list of subject classifications, keyed by enrolment id. A raw SQL
' query collects one row per enrolment line, subject mapping and curricular matrix of the
' requested turmas, with the period's grade and alinea when they exist. A second SubSonic query
' loads exam grades for the same turmas and year. Rows are then pruned by the turma-to-matrix map
' and by enrolment situation. The survivors are grouped by enrolment, and each row becomes a
' DTOClassificacoesMISI with its exam data attached and negative values blanked.
Imports InovarDal.MISI.BLL
Imports System.Xml.Serialization
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    Partial Public Class ExportacaoMISIService


#Region "Pré-Escolar"


        ''' <summary>
        ''' The keys of ListaTurmasMatrizPreEscolarExportar are the turma ids to export, and each
        ''' value lists the matrix ids to keep for that turma. Periodo chooses which period's grade
        ''' and alinea columns are read, and DataMaxima is the cut-off date for enrolments whose
        ''' situation is not 1. The result maps each surviving Fk_Matricula to its classification
        ''' DTOs, in the order the rows come back from the query.
        ''' </summary>
        Public Function ConstroiListaNotasPreEscolar(Periodo As Integer, AnoLectivo As Integer, DataMaxima As Date, ListaTurmasMatrizPreEscolarExportar As Dictionary(Of Integer, List(Of Integer))) As Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
            Dim ListaFinal As New Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
            Dim StrQuery As String = ""

            Dim StrColNotas As String = ""
            Dim StrColAlinea As String = ""
            Dim uService As New UtilService
            ' Used only to work out the per-student subject parameter when a row has a MISI
            ' subject mapping.
            Dim misiService As New MISIService

            ' Fk_Ano values that the query keeps; the string is pasted as-is into the IN clause of
            ' the WHERE.
            Dim NiveisEducativosUtilizarNomeCompleto As String = "(1, 2, 3, 4)"

            ' The list starts with -1, so the IN clause is still a well-formed list when the
            ' dictionary is empty. For example, keys 5 and 8 give "(-1, 5, 8)", and no keys give
            ' "(-1)".
            Dim StrListaRestricaoTurma As String = "(-1"
            For Each IDTurmaKey In ListaTurmasMatrizPreEscolarExportar.Keys
                StrListaRestricaoTurma &= ", " & IDTurmaKey
            Next
            StrListaRestricaoTurma &= ")"
            ' The chosen note and alinea columns are used in the SELECT list, in the join to
            ' TabelaAvaliacaoAlinea and in the GROUP BY, so all three stay consistent for the
            ' period.
            Select Case Periodo
                Case 1
                    StrColAlinea = DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo
                    StrColNotas = DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P
                Case 2
                    StrColAlinea = DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo
                    StrColNotas = DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P
                Case 3
                    StrColAlinea = DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo
                    StrColNotas = DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P
            End Select

            ' The aliases set here (Nota, Alinea, IDAlinea, IDMatriz, IDTurma,
            ' IDSituacaoMatricula, Cod_MISI, PkDisciplinaTurmaMISI, IDGrupoOpcaoDisciplinar) are
            ' the names read from the rows below. Renaming one here means changing the matching
            ' row lookup as well.
            StrQuery = "SELECT " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & ", " & DALENSINOBASICO.Tables.Disciplina & "." & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & ", " & DALENSINOBASICO.Tables.Disciplina & "." & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & ", " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI & " AS PkDisciplinaTurmaMISI, " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.CodigoMISI & " AS Cod_MISI, " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI & ", " & StrColNotas & " AS Nota, " & DALENSINOBASICO.Tables.TabelaAvaliacaoAlinea & "." & DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Descricao & " AS Alinea, " & DALENSINOBASICO.Tables.LinhaMatriculaNota & "." & StrColNotas & " AS IDNota, " & DALENSINOBASICO.Tables.LinhaMatriculaNota & "." & StrColAlinea & " AS IDAlinea, " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS IDGrupoOpcaoDisciplinar, " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS IDMatriz, " & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & " AS IDTurma, " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " AS IDSituacaoMatricula, " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.DataSituacao & " "

            ' Inner joins require each row to have an enrolment line, a turma, a MISI subject
            ' mapping, a matrix and an offer. Disciplina, the grade row and the alinea are
            ' left-joined, so students without a grade still appear, with nulls in those columns.
            StrQuery &= "FROM " & DALENSINOBASICO.Tables.Matricula & " INNER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.Tables.Matricula & "." & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " INNER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.Tables.Matricula & "." & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " = " & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & " INNER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.DisciplinaTurmaMISI & " ON " & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma & " INNER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " = " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.Tables.OfertaTurno & "." & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " INNER JOIN "
            ' The offer join checks three conditions together. A row survives only when the
            ' enrolment line's offer belongs to the same turma and the same matrix as the MISI
            ' mapping, which keeps subject mappings of other matrices off each student.
            StrQuery &= DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.Tables.OfertaTurno & "." & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.Tables.OfertaCurricular & "." & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " AND " & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & DALENSINOBASICO.Tables.OfertaCurricular & "." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " AND " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DALENSINOBASICO.Tables.OfertaCurricular & "." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " LEFT OUTER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.Disciplina & " ON " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & DALENSINOBASICO.Tables.Disciplina & "." & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " LEFT OUTER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & DALENSINOBASICO.Tables.LinhaMatriculaNota & "." & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " LEFT OUTER JOIN "
            StrQuery &= DALENSINOBASICO.Tables.TabelaAvaliacaoAlinea & " ON " & DALENSINOBASICO.Tables.LinhaMatriculaNota & "." & StrColAlinea & " = " & DALENSINOBASICO.Tables.TabelaAvaliacaoAlinea & "." & DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea & " "

            ' Only AnoLectivo goes in as a parameter; the turma list and the Fk_Ano list are
            ' concatenated integers.
            StrQuery &= "WHERE (" & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN " & NiveisEducativosUtilizarNomeCompleto & ") AND (" & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & " IN " & StrListaRestricaoTurma & ") "
            ' Every selected column is listed here, so the GROUP BY works as a DISTINCT that
            ' collapses duplicate rows produced by the joins.
            StrQuery &= "GROUP BY " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & ", " & DALENSINOBASICO.Tables.Disciplina & "." & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & ", " & DALENSINOBASICO.Tables.Disciplina & "." & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & ", " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI & ", " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.CodigoMISI & ", " & DALENSINOBASICO.Tables.DisciplinaTurmaMISI & "." & DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI & ", " & DALENSINOBASICO.Tables.TabelaAvaliacaoAlinea & "." & DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Descricao & ", " & StrColNotas & ", " & DALENSINOBASICO.Tables.LinhaMatriculaNota & "." & StrColAlinea & ", " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & ", " & DALENSINOBASICO.Tables.MatrizCurricular & "." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & ", " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.DataSituacao & " "

            ' Runs against the Basico provider with AnoLectivo bound to @AnoLectivo.
            Dim ListaAlunosDados As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, StrQuery, MilaLia.Core.SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))

            ' Exam rows are reached through the student: RegistoExame joins Matricula on Fk_Aluno,
            ' then Turma. They are filtered to the same turmas and school year, with aliases that
            ' match the Select filter and Try lookups further down.
            Dim dtNotasExames As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame", DALENSINOBASICO.RegistoExame.Columns.Fk_Disciplina & " Fk_Disciplina", DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " Pk_Matricula", DALENSINOBASICO.RegistoExame.Columns.AlunoExterno & " Externo", DALENSINOBASICO.RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase").
                                           From(DALENSINOBASICO.RegistoExame.Schema).
                                           InnerJoin(DALENSINOBASICO.Matricula.Fk_AlunoColumn, DALENSINOBASICO.RegistoExame.Fk_AlunoColumn).
                                           InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                                           Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(ListaTurmasMatrizPreEscolarExportar.Keys).
                                           And(DALENSINOBASICO.RegistoExame.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                                           ExecuteDataSet.Tables(0)

            'Limpar Alunos de Turmas / Matrizes desnecessários.
            For Each kvpIDTurma As Integer In ListaTurmasMatrizPreEscolarExportar.Keys
                ' DataTable.Select returns an array, so removing rows from the table inside this
                ' loop does not disturb the iteration.
                For Each drMatriculaApagar As DataRow In ListaAlunosDados.Select("IDTurma = " & kvpIDTurma & "")
                    ' Keeps only matrices listed for the turma. For example, if turma 5 maps to
                    ' {10, 12}, a row with IDTurma 5 and IDMatriz 11 is dropped.
                    If Not ListaTurmasMatrizPreEscolarExportar(kvpIDTurma).Contains(CInt(drMatriculaApagar("IDMatriz"))) Then
                        'Remover da Exportação
                        ListaAlunosDados.Rows.Remove(drMatriculaApagar)
                    Else
                        ' A null situation, or situation 1, keeps the row without any date check.
                        If Not drMatriculaApagar("IDSituacaoMatricula") Is DBNull.Value Then
                            If CInt(drMatriculaApagar("IDSituacaoMatricula")) <> 1 Then
                                If Not drMatriculaApagar("DataSituacao") Is DBNull.Value Then
                                    ' With another situation, the row is kept only when
                                    ' DataSituacao is on or after DataMaxima. A date one day
                                    ' before DataMaxima removes it, and the same date keeps it.
                                    If DataMaxima > UtilService.CDateMinha(CStr(drMatriculaApagar("DataSituacao"))) Then
                                        'Remover dos Transferidos Antes do fim de cada Período
                                        ListaAlunosDados.Rows.Remove(drMatriculaApagar)
                                    End If
                                Else
                                    ' A situation other than 1 with no DataSituacao is always
                                    ' removed.
                                    ListaAlunosDados.Rows.Remove(drMatriculaApagar)
                                End If
                            End If
                        End If
                    End If
                Next
                ' Commits the removals before the next turma's Select runs over the table.
                ListaAlunosDados.AcceptChanges()
            Next

            With ListaAlunosDados

                ' The first row seen for an enrolment builds that enrolment's whole list through
                ' the Select below. Later rows of the same enrolment are skipped by the
                ' ContainsKey check.
                For Each drListaNotasMatricula As DataRow In .Rows

                    If Not ListaFinal.ContainsKey(CInt(drListaNotasMatricula(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula))) Then
                        Dim ListaAlunoClassificoesMISI As New List(Of DALDTOs.DTOClassificacoesMISI)

                        Dim ColFk_Matricula As Integer = CInt(drListaNotasMatricula(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula))

                        For Each drNotaMatricula As DataRow In ListaAlunosDados.Select(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & ColFk_Matricula & "")
                            ' Defaults used when the column is null: the MISI code falls back to
                            ' "0", which is also what CInt receives in the parameter call below.
                            Dim ColCodigoMISI As String = "0"
                            Dim ColParametroDisciplinaMISI As String = ""
                            Dim ColClassificacao As String = ""
                            Dim ColFk_AlineasPeriodoMISI As Integer = 0
                            Dim ColDescricaoAlinea As String = ""

                            Dim ColNotaExame As String = "0"
                            Dim ColNotaExameRecurso As String = "0"


                            If Not drNotaMatricula("Cod_Misi") Is DBNull.Value Then
                                ColCodigoMISI = CStr(drNotaMatricula("Cod_Misi"))
                            End If

                            If Not drNotaMatricula(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI) Is DBNull.Value Then
                                ColParametroDisciplinaMISI = CStr(drNotaMatricula(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI))
                            End If

                            ' When the row carries a MISI mapping id, the parameter is replaced by
                            ' the service's result for this enrolment. The value read from the
                            ' mapping column is passed along in the call.
                            If Not drNotaMatricula("PkDisciplinaTurmaMISI") Is DBNull.Value Then
                                ColParametroDisciplinaMISI = misiService.DaParametroDisciplinaTurmaMISIAluno(ColFk_Matricula, drNotaMatricula.Try("PkDisciplinaTurmaMISI", 0), CInt(ColCodigoMISI), ColParametroDisciplinaMISI)
                            End If

                            If Not drNotaMatricula("Nota") Is DBNull.Value Then
                                ColClassificacao = CStr(drNotaMatricula("Nota"))
                            End If
                            If Not drNotaMatricula("IDAlinea") Is DBNull.Value Then
                                ColFk_AlineasPeriodoMISI = drNotaMatricula.Try("IDAlinea", 0)
                            End If
                            If Not drNotaMatricula("Alinea") Is DBNull.Value Then
                                ColDescricaoAlinea = CStr(drNotaMatricula("Alinea"))
                            End If

                            ' The subject id is the key used to match exam rows for this
                            ' enrolment.
                            Dim ColIDDisciplina As Integer = CInt(drNotaMatricula(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina))

                            ' Only the first matching exam row is used. With no match, both exam
                            ' grades stay "0" and AlunoExterno stays False.
                            Dim ListaDadosExame As DataRow() = dtNotasExames.Select("Pk_Matricula = " & ColFk_Matricula & " AND Fk_Disciplina = " & ColIDDisciplina)
                            Dim AlunoExterno As Boolean = False
                            If ListaDadosExame.Length > 0 Then
                                '-1 se Null
                                ColNotaExame = ListaDadosExame(0).Try("Fk_NotaExame")
                                ColNotaExameRecurso = ListaDadosExame(0).Try("NotaExame2Fase")
                                AlunoExterno = ListaDadosExame(0).Try("Externo", False)
                            End If

                            'Corrigir para remover os valores negativos
                            If ColClassificacao.StartsWith("-") Then
                                ColClassificacao = ""
                            End If
                            If ColNotaExame.StartsWith("-") Then
                                ColNotaExame = ""
                            End If
                            If ColNotaExameRecurso.StartsWith("-") Then
                                ColNotaExameRecurso = ""
                            End If

                            ' ColClassificacao is passed in two argument positions. The alinea id
                            ' and description come from the period column chosen at the start, and
                            ' the group option id falls back to 0 through Try.
                            ListaAlunoClassificoesMISI.Add(New DALDTOs.DTOClassificacoesMISI(CInt(drNotaMatricula("IDTurma")),
                                                                                   True,
                                                                                   ColIDDisciplina,
                                                                                   CInt(drNotaMatricula("IDMatriz")),
                                                                                   CStr(drNotaMatricula(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)),
                                                                                   ColCodigoMISI,
                                                                                   ColParametroDisciplinaMISI,
                                                                                   ColClassificacao,
                                                                                   ColFk_AlineasPeriodoMISI,
                                                                                   ColDescricaoAlinea,
                                                                                   ColClassificacao,
                                                                                   ColNotaExame,
                                                                                   True,
                                                                                   AlunoExterno,
                                                                                   ColNotaExameRecurso,
                                                                                   drNotaMatricula.Try("IDGrupoOpcaoDisciplinar", 0)))
                        Next

                        ' The key is the same Fk_Matricula used in the Select above, so each
                        ' enrolment gets exactly one entry.
                        ListaFinal.Add(CInt(drListaNotasMatricula(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)), ListaAlunoClassificoesMISI)

                    End If


                Next

            End With

            ' Enrolments whose rows were all pruned have no entry in the result.
            Return ListaFinal

        End Function

#End Region

    End Class
End Namespace
