' Reads and writes secondary-school enrolment data through SubSonic records and hand-built SQL. It
' checks whether a student has deleted absences or grades to recover, saves class numbering,
' returns grade tables for a class and period, aligns an enrolment's class with its lines, and
' deletes enrolment lines together with their dependent rows. The two grade readers build SELECT
' text from generated column names with fixed aliases, run it with SQL.Q on the Basico connection,
' and then add ValorAlinea and DescricaoAlinea columns to every row. The methods share no instance
' state, and each builds its own collections and queries.
#Region "Imports"

Imports Faturacao.EnsinoSecundario.MensalidadesSecundario
Imports Faturacao.EscalaoSocial
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Utils
Imports MilaLia.Utilizadores
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports TalroZo.EnsinoBasico

#End Region

Namespace EnsinoSecundario
    Partial Public Class MatriculasService

#Region "Get"

        ''' <summary>
        ''' Returns True only when a header row exists for the student and school year and at least
        ''' one deleted absence or deleted grade row hangs off that header. For example, a header
        ''' with 0 absence rows and 2 grade rows gives True, and a header with 0 of each gives
        ''' False.
        ''' </summary>
        Public Function VerificaAlunoTemFaltasOuNotasParaRecuperar(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Boolean
            Dim resultado = DB.Select.From(AlunoFaltasNotasApagada.Schema).Where(AlunoFaltasNotasApagada.Columns.Fk_Aluno).IsEqualTo(idAluno).And(AlunoFaltasNotasApagada.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteSingle(Of AlunoFaltasNotasApagada)
            ' A missing header, or one whose key is 0, means there is nothing to look up, so the
            ' child queries are skipped.
            If resultado Is Nothing OrElse resultado.Pk_AlunosFaltasNotasApagadas = 0 Then
                Return False
            End If

            ' Both child collections are filtered by the header key, so only deletions recorded
            ' under this student and year are counted.
            Dim CollectionMatriculaFaltasApagada = New MatriculaFaltasApagadaCollection().Where(MatriculaFaltasApagada.Columns.Fk_AlunoFaltasNotasApagadas, resultado.Pk_AlunosFaltasNotasApagadas).Load()
            Dim CollectionMatriculaNotasApagada = New MatriculaNotasApagadaCollection().Where(MatriculaNotasApagada.Columns.Fk_AlunoFaltasNotasApagadas, resultado.Pk_AlunosFaltasNotasApagadas).Load()

            If CollectionMatriculaFaltasApagada.Count = 0 And CollectionMatriculaNotasApagada.Count = 0 Then
                Return False
            End If

            Return True
        End Function

#End Region

#Region "Save"

        ''' <summary>
        ''' lAlunos maps an enrolment key to the order number the student should have in class
        ''' pkTurma. If the class is the enrolment's own class, the number goes into
        ''' Matricula.NumeroOrdemTurma. Otherwise it goes into a MatriculaSecundarioExtra row for
        ''' that enrolment and class, which is created or updated. For example, {101 → 3} with
        ''' enrolment 101 in class 7 and pkTurma 7 sets NumeroOrdemTurma to 3. Nothing is written
        ''' until both batch saves at the end.
        ''' </summary>
        Public Sub GravaNumeracaoAlunosPorTurma(ByVal lAlunos As Dictionary(Of Integer, Integer), pkTurma As Integer)
            Dim CollectionMatricula As MatriculaCollection = New MatriculaCollection
            Dim CollectionMatriculaSecundarioExtra As MatriculaSecundarioExtraCollection = New MatriculaSecundarioExtraCollection

            For Each itmAlunos In lAlunos
                Dim rowAlunoMatricula As Matricula = New Matricula(itmAlunos.Key)
                ' Keys that load no existing enrolment produce a new record, and those are skipped
                ' rather than saved.
                If rowAlunoMatricula.IsNew Then Continue For

                If rowAlunoMatricula.Fk_Turma = pkTurma Then
                    rowAlunoMatricula.NumeroOrdemTurma = itmAlunos.Value
                    CollectionMatricula.Add(rowAlunoMatricula)
                Else
                    ' At most one extra-numbering row is expected per enrolment and class, and
                    ' ExecuteSingle takes that row if it exists.
                    Dim rowAlunoMatriculaSecundarioExtra As MatriculaSecundarioExtra = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(rowAlunoMatricula.Pk_Matricula).ExecuteSingle(Of MatriculaSecundarioExtra)()
                    If rowAlunoMatriculaSecundarioExtra Is Nothing Then
                        Dim newrowAlunoMatriculaSecundarioExtra As New MatriculaSecundarioExtra()

                        newrowAlunoMatriculaSecundarioExtra.Fk_Turma = pkTurma
                        newrowAlunoMatriculaSecundarioExtra.Numeracao = itmAlunos.Value
                        newrowAlunoMatriculaSecundarioExtra.Fk_Matricula = rowAlunoMatricula.Pk_Matricula

                        CollectionMatriculaSecundarioExtra.Add(newrowAlunoMatriculaSecundarioExtra)
                    Else
                        ' The existing row is reloaded by its primary key, and only Numeracao is
                        ' changed before it is queued for the batch save.
                        Dim rowAlunoMatriculaSecundarioExtraUpdate As New MatriculaSecundarioExtra(rowAlunoMatriculaSecundarioExtra.Pk_MatriculaSecundarioExtra)
                        rowAlunoMatriculaSecundarioExtraUpdate.Numeracao = itmAlunos.Value

                        CollectionMatriculaSecundarioExtra.Add(rowAlunoMatriculaSecundarioExtraUpdate)
                    End If
                End If
            Next

            ' Enrolment numbers are saved first and extra-class numbers second, each collection as
            ' one batch.
            CollectionMatricula.BatchSave()
            CollectionMatriculaSecundarioExtra.BatchSave()
        End Sub

#End Region

#Region "Delete"


#End Region

#Region "Notas"

        ''' <summary>
        ''' Returns one row per enrolment and discipline with the interim grade for the chosen
        ''' period. It unions regular enrolment lines in class pkTurma with curriculum-addition
        ''' rows, then resolves each row's criterion key into its value and description.
        ''' </summary>
        Public Function DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma As Integer, pksDisciplinas As List(Of Integer), pksMatriculas As List(Of Integer), periodo As Integer) As DataTable

            Dim _utilsServices As New TalroZo.GLOBAL_.UtilService()
            Dim sqlSelectLinhasMatricula As String = ""
            Dim sqlSelectLinhasMatriculaIntercalar As String = ""
            ' Both select lists use the same aliases, Fk_Matricula, Fk_Disciplina, ValorNota,
            ' DescricaoNota and Fk_Alinea, so the second table's rows fall into the first table's
            ' columns when the two are merged.
            sqlSelectLinhasMatricula &= String.Format("{0} AS Fk_Matricula, ", LinhaMatricula.Columns.Fk_Matricula)
            sqlSelectLinhasMatricula &= String.Format("{0} AS Fk_Disciplina, ", MatrizCurricular.Columns.Fk_Disciplina)
            sqlSelectLinhasMatricula &= String.Format("{0} AS Fk_GrupoOpcaoDisciplinar, ", MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)
            sqlSelectLinhasMatricula &= String.Format("{0} AS FK_TipoDisciplina, ", CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina)


            sqlSelectLinhasMatriculaIntercalar &= String.Format("{0} AS Fk_Matricula, ", AdicaoCurriculoAluno.Columns.Fk_Matricula)
            sqlSelectLinhasMatriculaIntercalar &= String.Format("{0} AS Fk_Disciplina, ", AdicaoCurriculoAluno.Columns.Fk_Disciplina)

            ' periodo 1, 2 or 3 picks which grade, description and criterion columns are read from
            ' each source table.
            Select Case periodo
                Case 1
                    sqlSelectLinhasMatricula &= String.Join(", ", LinhaMatriculaNotasIntercalare.Columns.Nota1P & " ValorNota", LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao & " DescricaoNota", LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea1Periodo & " Fk_Alinea")
                    sqlSelectLinhasMatriculaIntercalar &= String.Join(", ", AdicaoCurriculoAluno.Columns.Nota1PIntercalar & " ValorNota", AdicaoCurriculoAluno.Columns.Nota1PIntercalarDescricao & " DescricaoNota", AdicaoCurriculoAluno.Columns.Fk_Alinea1PeriodoIntercalar & " Fk_Alinea")
                Case 2
                    sqlSelectLinhasMatricula &= String.Join(", ", LinhaMatriculaNotasIntercalare.Columns.Nota2P & " ValorNota", LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao & " DescricaoNota", LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea2Periodo & " Fk_Alinea")
                    sqlSelectLinhasMatriculaIntercalar &= String.Join(", ", AdicaoCurriculoAluno.Columns.Nota2PIntercalar & " ValorNota", AdicaoCurriculoAluno.Columns.Nota2PIntercalarDescricao & " DescricaoNota", AdicaoCurriculoAluno.Columns.Fk_Alinea2PeriodoIntercalar & " Fk_Alinea")
                Case 3
                    sqlSelectLinhasMatricula &= String.Join(", ", LinhaMatriculaNotasIntercalare.Columns.Nota3P & " ValorNota", LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao & " DescricaoNota", LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea3Periodo & " Fk_Alinea")
                    sqlSelectLinhasMatriculaIntercalar &= String.Join(", ", AdicaoCurriculoAluno.Columns.Nota3PIntercalar & " ValorNota", AdicaoCurriculoAluno.Columns.Nota3PIntercalarDescricao & " DescricaoNota", AdicaoCurriculoAluno.Columns.Fk_Alinea3PeriodoIntercalar & " Fk_Alinea")
            End Select
            ' The nested INNER JOIN ... ON ... ON form joins the interim-grade table to the
            ' enrolment line before the line is tied to the class offering. The LEFT JOIN keeps
            ' disciplines that have no type mapping, and their FK_TipoDisciplina comes back null.
            ' Only the class key is passed as a parameter, and the two IN lists are embedded as
            ' SQL text built by BuildIN.
            Dim sqlstrLinhasMatricula As String = "SELECT " & sqlSelectLinhasMatricula &
                    " FROM " & Tables.OfertaTurno & " INNER JOIN" &
                    " " & Tables.LinhaMatriculaNotasIntercalare & " INNER JOIN" &
                    " " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula & " ON " & OfertaTurno.Columns.Pk_OfertaTurno & " = " & LinhaMatricula.Columns.Fk_OfertaTurno & " INNER JOIN" &
                    " " & Tables.OfertaCurricular & " INNER JOIN" &
                    " " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                    " LEFT JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn.QualifiedName &
                    " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") &
                        " AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma"

            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlstrLinhasMatricula, SQL.Parameter(Of Integer)("pkTurma", pkTurma))


            ' Curriculum additions are filtered only by enrolment and discipline, not by pkTurma.
            Dim sqlstrLinhasIntercalar As String = "SELECT " & sqlSelectLinhasMatriculaIntercalar &
                     " FROM " & Tables.AdicaoCurriculoAluno & " WHERE " & AdicaoCurriculoAluno.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") & " AND " & AdicaoCurriculoAluno.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "")

            Dim dtintercalares = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlstrLinhasIntercalar, SQL.EmptyParam)

            ' This query returns no option-group or discipline-type columns, so they are added and
            ' filled through SetValueToCellsOn to match the first table before the merge.
            dtintercalares.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Integer))
            dtintercalares = GLOBAL_.UtilService.SetValueToCellsOn(dtintercalares, "", "Fk_GrupoOpcaoDisciplinar # 0")
            dtintercalares.Columns.Add("FK_TipoDisciplina", GetType(Integer))
            dtintercalares = GLOBAL_.UtilService.SetValueToCellsOn(dtintercalares, "", "FK_TipoDisciplina # 0")

            ' The interim-addition rows are appended to the regular-line rows in the table that is
            ' returned.
            dt.Merge(dtintercalares)

            dt.Columns.Add("ValorAlinea", GetType(String))
            dt.Columns.Add("DescricaoAlinea", GetType(String))
            dt.AcceptChanges()

            ' The criterion lookup is built once from the distinct Fk_Alinea values in all merged
            ' rows, which avoids one query per row.
            Dim alineas = EnsinoBasico.UtilService.HashAvaliacaoAlineas(dt.Distinct(Of Int32)("Fk_Alinea"))
            Dim servicoUtil As New GLOBAL_.UtilService

            For Each dr As DataRow In dt.Rows
                ' Fk_Alinea is rewritten through TryGetValue with a default of 0, so the CInt on
                ' the next line reads a number even where the column held no value.
                dr("Fk_Alinea") = servicoUtil.TryGetValue(Of Integer)(dr("Fk_Alinea"), 0)

                Dim pkAlinea As Integer = CInt(dr("Fk_Alinea"))
                Dim valorAlinea As String = ""
                Dim descAlinea As String = ""
                ' Keys of 0, or keys missing from the lookup, leave both criterion fields as empty
                ' strings, so these columns are never null in the returned table.
                If pkAlinea > 0 AndAlso alineas.ContainsKey(pkAlinea) Then
                    Dim alinea = alineas.Item(pkAlinea)
                    valorAlinea = alinea.Valor
                    descAlinea = alinea.Descricao
                End If
                dr("ValorAlinea") = valorAlinea
                dr("DescricaoAlinea") = descAlinea
                dr("FK_TipoDisciplina") = servicoUtil.TryGetValue(Of Integer)(dr("FK_TipoDisciplina"), 0)
                ' Each row is marked unchanged after it is edited, so the returned table carries
                ' no pending modifications.
                dr.AcceptChanges()
            Next
            dt.AcceptChanges()

            Return dt
        End Function

        ''' <summary>
        ''' Returns the proposed grade, its description, the period grade and the criteria grade for
        ''' the chosen period, for each enrolment and discipline in class pkTurma. The four
        ''' dictionaries map periodo to column names, so any periodo other than 1, 2 or 3 makes Item
        ''' throw KeyNotFoundException before any SQL runs.
        ''' </summary>
        Public Function DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioPropostas(pksDisciplinas As List(Of Integer), pksMatriculas As List(Of Integer), periodo As Integer, pkTurma As Integer) As DataTable

            Dim dicNotasProposta As New Dictionary(Of Integer, String)()
            Dim dicDescricoesNotasProposta As New Dictionary(Of Integer, String)()
            Dim dicNotas As New Dictionary(Of Integer, String)()
            Dim dicNotasCriterios As New Dictionary(Of Integer, String)()
            dicNotasProposta.Add(1, LinhaMatriculaNota.Columns.NotaProposta1P)
            dicNotasProposta.Add(2, LinhaMatriculaNota.Columns.NotaProposta2P)
            dicNotasProposta.Add(3, LinhaMatriculaNota.Columns.NotaProposta3P)
            dicNotas.Add(1, LinhaMatriculaNota.Columns.Nota1P)
            dicNotas.Add(2, LinhaMatriculaNota.Columns.Nota2P)
            dicNotas.Add(3, LinhaMatriculaNota.Columns.Nota3P)
            dicDescricoesNotasProposta.Add(1, LinhaMatriculaNota.Columns.NotaProposta1PDescricao)
            dicDescricoesNotasProposta.Add(2, LinhaMatriculaNota.Columns.NotaProposta2PDescricao)
            dicDescricoesNotasProposta.Add(3, LinhaMatriculaNota.Columns.NotaProposta3PDescricao)
            dicNotasCriterios.Add(1, LinhaMatriculaNota.Columns.NotaCriterios1P)
            dicNotasCriterios.Add(2, LinhaMatriculaNota.Columns.NotaCriterios2P)
            dicNotasCriterios.Add(3, LinhaMatriculaNota.Columns.NotaCriterios3P)


            Dim _utilsServices As New TalroZo.GLOBAL_.UtilService()
            Dim sqlSelectLinhasMatricula As String


            ' The aliases ValorNota and DescricaoNota hold the proposed grade, not the final one,
            ' and the final grade is returned separately as Nota.
            sqlSelectLinhasMatricula = String.Join(", ", LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula", MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina", MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar", CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " Fk_TipoDisciplina", dicNotasProposta.Item(periodo) & " ValorNota", dicDescricoesNotasProposta.Item(periodo) & " DescricaoNota ", dicNotas.Item(periodo) & " Nota ", dicNotasCriterios.Item(periodo) & " NotaCriterios ")

            ' The LEFT JOIN to grades keeps enrolment lines that have no grade row yet, with null
            ' grade columns. The DistribuicaoCurricular join, together with the year condition,
            ' keeps only curriculum rows for the class's own year. Lines whose situation value is
            ' 5 are left out. DISTINCT removes rows duplicated by the distribution join.
            Dim sqlstrLinhasMatricula As String = "SELECT DISTINCT " & sqlSelectLinhasMatricula &
                  " FROM " & Tables.LinhaMatricula &
                  " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                  " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                  " JOIN " & Tables.Turma & " ON " & OfertaCurricular.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma &
                  " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                  " JOIN " & Tables.DistribuicaoCurricular & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName &
                  " LEFT JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula &
                  " LEFT JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn.QualifiedName &
                  " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") &
                  " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 " &
                  " AND " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " = " & Turma.Fk_AnoColumn.QualifiedName &
                 " AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma"


            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlstrLinhasMatricula, SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            ' No criterion lookup is done here. Both columns are added and set to empty strings so
            ' callers get the same column names as the interim reader.
            dt.Columns.Add("ValorAlinea", GetType(String))
            dt.Columns.Add("DescricaoAlinea", GetType(String))
            dt.AcceptChanges()
            Dim servicoUtil As New GLOBAL_.UtilService
            For Each dr As DataRow In dt.Rows

                Dim valorAlinea As String = ""
                Dim descAlinea As String = ""

                dr("ValorAlinea") = valorAlinea
                dr("DescricaoAlinea") = descAlinea
                ' A missing discipline type becomes 0 through TryGetValue, as in the interim
                ' reader.
                dr("Fk_TipoDisciplina") = servicoUtil.TryGetValue(Of Integer)(dr("Fk_TipoDisciplina"), 0)
                dr.AcceptChanges()
            Next
            dt.AcceptChanges()

            Return dt
        End Function

#End Region

#Region "Admissão"

        ''' <summary>
        ''' Sets the enrolment's class to the class of its enrolment line with the highest year.
        ''' Lines whose situation value is 9 are ignored, and if no line remains, the method returns
        ''' without loading or saving anything.
        ''' </summary>
        Public Sub ValidaMatricula(ByVal idMatricula As Integer)

            ' The inner joins drop lines whose offering, curricular matrix or class is missing.
            ' Sorting by year descending puts the highest-year class in row 0.
            Dim dtLinhasMatricula = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatricula.Columns.Fk_SituacaoMatricula, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, Turma.Columns.Pk_Turma, Turma.Columns.Fk_Ano).
           From(LinhaMatricula.Schema).
           InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
           InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
           InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
           InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
           Where(LinhaMatricula.Columns.Fk_Matricula).
           IsEqualTo(idMatricula).
           And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(9).
           OrderDesc(Turma.Columns.Fk_Ano).
           ExecuteDataSet().Tables(0)

            If dtLinhasMatricula.Rows.Count = 0 Then Exit Sub
            Dim rowMatricula As New Matricula(idMatricula)

            'validar turma
            Dim pkTurma As Integer = CInt(dtLinhasMatricula.Rows(0)(Turma.Columns.Pk_Turma))
            ' The class is assigned only when it differs, but Save runs either way.
            If rowMatricula.Fk_Turma <> pkTurma Then rowMatricula.Fk_Turma = pkTurma

            rowMatricula.Save()
        End Sub

        ''' <summary>
        ''' Deletes one curriculum-addition row by its primary key.
        ''' </summary>
        Public Sub ApagaLinhaAdicaoCurricular(id As Integer)
            ActiveRecord(Of AdicaoCurriculoAluno).Delete(id)
        End Sub

        ''' <summary>
        ''' Removes an enrolment line, its absence rows, its grade row and that grade row's
        ''' secondary-grade rows.
        ''' </summary>
        Public Sub ApagaLinhaMatricula(idLinhaMatricula As Integer)
            ActiveRecord(Of LinhaMatricula).Delete(idLinhaMatricula)

            ActiveRecord(Of MatriculaFaltum).Delete(MatriculaFaltum.Columns.Fk_LinhaMatricula, idLinhaMatricula)

            ' The grade row is loaded by the line key to get its primary key, which is needed to
            ' delete its secondary-grade children.
            Dim rowLinhaMatriculaNota As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula)
            ' The child secondary-grade rows are deleted before the grade row that they reference.
            ActiveRecord(Of LinhaMatriculaNotasSecundario).Delete(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, rowLinhaMatriculaNota.Pk_LinhaMatriculaNota)
            ActiveRecord(Of LinhaMatriculaNota).Delete(rowLinhaMatriculaNota.Pk_LinhaMatriculaNota)
        End Sub

#End Region

    End Class

End Namespace
