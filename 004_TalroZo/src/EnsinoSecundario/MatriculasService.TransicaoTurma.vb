' Reads and writes per-registration data for secondary-school classes: the transition evaluation
' stored per registration and class, whether a student passes in a school year, exams for a
' discipline, class order numbers, the registration's overall status, a text summary of its flags,
' and a grade table that combines curriculum lines with added disciplines. Each public method
' builds its own queries or entity objects and keeps no state between calls, so callers may use
' them in any order. GuardaTransicaoTurma is the only one here that writes an audit log, and it
' does so only when an existing evaluation changes.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoSecundario

    Partial Public Class MatriculasService

        ''' <summary>
        ''' Upserts the evaluation row keyed by (registration, class). The first save for a pair
        ''' inserts with no log entry. Later saves load the existing row, log the old and new
        ''' evaluation descriptions when the id differs, and then save the new id even when it is
        ''' unchanged. The object built from user, ip and 50 is passed to both saves.
        ''' </summary>
        Public Sub GuardaTransicaoTurma(idTurma As Integer, idMatricula As Integer, idTransicao As Integer, user As String, ip As String)
            Dim us As New GLOBAL_.UtilService
            Dim bu = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
            ' Rows matching this registration and class decide between insert and update. Only the
            ' first row is used if more than one exists.
            Dim dcn = DB.Select() _
                        .From(AvaliacaoMatriculaTurma.Schema) _
                        .Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                        .And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
                        .ExecuteDataSet().Tables(0)

            If dcn.Rows.Count = 0 Then
                Dim amt As New AvaliacaoMatriculaTurma
                amt.Fk_Matricula = idMatricula
                amt.Fk_Turma = idTurma
                amt.Fk_AvaliacaoMatricula = idTransicao
                amt.Save(bu)
            Else
                Dim pk As Integer = CInt(dcn.Rows(0)(AvaliacaoMatriculaTurma.Columns.Pk_AvaliacaoMatriculaTurma))

                Dim amt As New AvaliacaoMatriculaTurma(pk)
                ' 0 is passed as the fallback when the stored evaluation id cannot be read as an
                ' integer.
                Dim ultimaSituacao As Integer = us.TryGetValue(Of Integer)(amt.Fk_AvaliacaoMatricula, 0)

                If (ultimaSituacao <> idTransicao) Then
                    Dim tsUltimaSituacao As String = New AvaliacaoMatricula(ultimaSituacao).Avaliacao
                    Dim tsNovaSituacao As String = New AvaliacaoMatricula(idTransicao).Avaliacao
                    ' The log gets the registration id and the readable descriptions rather than
                    ' the raw ids. For example, changing from evaluation 2 to evaluation 3 logs
                    ' the Avaliacao text of each.
                    EnsinoBasico.Log.TrataSituacaoAluno.SaveLog("A7548434-BF42-4E26-AEC0-3CCFA437F498", idMatricula, tsUltimaSituacao, tsNovaSituacao, user, ip)
                End If

                amt.Fk_AvaliacaoMatricula = idTransicao
                amt.Save(bu)
            End If
        End Sub

        ''' <summary>
        ''' Returns the highest non-zero guardian id across all of the student's registrations, or
        ''' 0.
        ''' </summary>
        Private Function getLastEncEduAluno(fkAluno As Integer) As Integer
            Dim dcn = DB.Select("MAX(" & Matricula.Columns.Fk_EncarregadoEducacao & ") AS " & Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema) _
                        .Where(Matricula.Columns.Fk_EncarregadoEducacao).IsNotEqualTo(0) _
                        .And(Matricula.Columns.Fk_Aluno).IsEqualTo(fkAluno) _
                        .ExecuteDataSet().Tables(0)
            ' An aggregate without GROUP BY yields one row whose value is NULL when nothing
            ' matches, so that case reaches the conversion below with 0 as its fallback.
            If dcn.Rows.Count = 0 Then Return 0
            Return New GLOBAL_.UtilService().TryGetValue(Of Integer)(dcn.Rows(0)(Matricula.Columns.Fk_EncarregadoEducacao), 0)
        End Function

        ''' <summary>
        ''' Decides whether the student passes in the given school year, using the first row of
        ''' their registrations in classes of that year, with situation 7 excluded.
        ''' </summary>
        Public Function VerificaAlunoTransita(pkAluno As Integer, anoLectivo As Integer) As Boolean
            ' The LEFT JOIN keeps registrations that have no evaluation for their current class;
            ' such rows carry a NULL Fk_AvaliacaoMatricula and fall through to the text check.
            Using dt = SQL.Q(ConnString.SubsonicProviderHelpers.Basico,
"SELECT DISTINCT " & Matricula.Columns.TransitaExtenso & " TransitaExtenso, " & AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula & " Fk_AvaliacaoMatricula " &
"FROM " & Tables.Matricula & " " &
"JOIN " & Tables.Turma & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma & " " &
"LEFT JOIN " & Tables.AvaliacaoMatriculaTurma & " ON " & Matricula.Columns.Pk_Matricula & " = " & AvaliacaoMatriculaTurma.Columns.Fk_Matricula & " " &
                "AND " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName & " " &
"WHERE " & Matricula.Columns.Fk_Aluno & " = @pkAluno AND " & Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " <> 7 " &
"AND " & Turma.Columns.AnoLectivo & " = @anoLectivo",
                        SQL.Parameter(Of Integer)("pkAluno", pkAluno),
                        SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))

                If dt.Rows.Count = 0 Then Return False
                Dim fkAvMatr = DataRows.Try(dt.Rows(0), "Fk_AvaliacaoMatricula", 0)
                ' A stored evaluation takes precedence: ids 1 and 3 return True and any other
                ' positive id returns False, whatever the text column says.
                If fkAvMatr > 0 Then
                    Return {1, 3}.Contains(fkAvMatr)
                End If

                ' Without an evaluation id, the extended text must equal one of these three words
                ' exactly; the array Contains is case-sensitive, so an empty or null value gives
                ' False.
                Dim tsSitAv = DataRows.Try(Of String)(dt.Rows(0), "TransitaExtenso", "")
                Return {"Transita", "Concluiu", "Aprovado"}.Contains(tsSitAv)
            End Using
        End Function

        Public Function GetExamesParaTermos(idAluno As Integer, idDisciplina As Integer, idTipo As Integer, idGrupo As Integer, anoLectivo As Integer) As List(Of GalmelioDal.DALENSINOBASICO.ExameSecundario)
            ' These discipline ids are redirected to discipline 168 with all other filters kept.
            ' Because 168 is not in the list, the recursion stops after one step.
            If Lists.IsIn(Of Integer)(idDisciplina, {379, 1019, 1022}) Then
                Return GetExamesParaTermos(idAluno, 168, idTipo, idGrupo, anoLectivo)
            Else
                ' Matches exams by student, discipline, option group and year through the
                ' exam-to-discipline link, and only those whose Ingresso is NULL or 0.
                Dim select1 As String =
"SELECT " & Tables.ExameSecundario & ".* " &
" FROM " & Tables.ExameSecundario &
" JOIN " & Tables.LigacaoExameDisciplinaENE & " ON " & ExameSecundario.CodExameColumn.QualifiedName & " = " & LigacaoExameDisciplinaENE.CodExameColumn.QualifiedName &
" JOIN " & Tables.DisciplinaENE & " ON " & LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn.QualifiedName & " = " & DisciplinaENE.Pk_DisciplinaEnesColumn.QualifiedName &
" WHERE " & ExameSecundario.Fk_AlunoColumn.QualifiedName & " = @idAluno And " &
DisciplinaENE.Fk_DisciplinaColumn.QualifiedName & " = @idDisciplina And " &
DisciplinaENE.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " = @idGrupo And " &
ExameSecundario.AnoLectivoColumn.QualifiedName & " = @anoLectivo And isnull(" & ExameSecundario.IngressoColumn.QualifiedName & ", 0) = 0 "
                ' The type filter is kept as a separate suffix so that the query can be rerun
                ' without it.
                Dim select2 As String = " And " & DisciplinaENE.Fk_TipoDisciplinaColumn.QualifiedName & " = @idTipo"

                Dim dt = SQL.Q(BdItem.Secundario, select1 & select2, SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Integer)("idDisciplina", idDisciplina), SQL.Parameter(Of Integer)("idGrupo", idGrupo), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo), SQL.Parameter(Of Integer)("idTipo", idTipo))
                ' When no exam matches the discipline type, the same query runs again without the
                ' type filter. For example, idTipo 2 with no type-2 rows returns the exams of
                ' every type for that discipline and group.
                If dt.Rows.Count = 0 Then
                    dt = SQL.Q(BdItem.Secundario, select1, SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Integer)("idDisciplina", idDisciplina), SQL.Parameter(Of Integer)("idGrupo", idGrupo), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))
                End If

                Return DataTables.ToTypedList(Of GalmelioDal.DALENSINOBASICO.ExameSecundario)(dt)
            End If
        End Function
        ''' <remarks>Se o aluno estiver na turma, apanha o num_ord da matrícula, se estiver inserido noutra turma, apanha a numeração dessa turma, ou o num_ord da matrícula</remarks>
        Public Function GetNumeroOrdemTurma(pkMatricula As Integer, pkTurma As Integer) As Integer
            ' Reads the registration's current class and its order number in that class. A
            ' registration that does not exist gives 0.
            Dim dcn = DB.Select(Matricula.Columns.Fk_Turma, Matricula.Columns.NumeroOrdemTurma) _
                        .From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula) _
                        .ExecuteDataSet().Tables(0)
            If dcn.Rows.Count = 0 Then Return 0

            Dim row As DataRow = dcn.Rows(0)
            Dim fkTurma As Integer = DataRows.Try(row, Matricula.Columns.Fk_Turma, 0)
            Dim numOrd = DataRows.Try(row, Matricula.Columns.NumeroOrdemTurma, 0)

            ' If the asked class is the registration's own class, its own order number is
            ' returned.
            If fkTurma = pkTurma Then Return numOrd

            ' For any other class, the number comes from the extra-registration row for that class
            ' and registration. When there is no such row, the registration's own order number is
            ' the fallback passed to FirstCell. For example, registration in class 10 with order
            ' 7, asked for class 12 with no extra row, returns 7.
            Using dt = DB.Select(MatriculaSecundarioExtra.Columns.Numeracao).From(MatriculaSecundarioExtra.Schema) _
                            .Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                            .And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                            .ExecuteDataSet().Tables(0)

                Return DataTables.FirstCell(Of Integer)(dt, numOrd)
            End Using
        End Function

        ''' <summary>
        ''' Overwrites only the overall situation. This save takes no user or ip argument, unlike
        ''' the saves in GuardaTransicaoTurma.
        ''' </summary>
        Public Sub SaveSituacaoGeralMatricula(idMatricula As Integer, idSituacao As Integer)
            Dim mat As New Matricula(idMatricula)
            mat.Fk_SituacaoDaMatricula = idSituacao
            mat.Save()
        End Sub

        ''' <summary>
        ''' Builds one line per flag set on the registration, in a fixed order, joined by newlines.
        ''' With no flags set the result is an empty string.
        ''' </summary>
        Public Function DaInformacaoExtraMatricula(idMatricula As Integer) As String
            Dim mat As New Matricula(idMatricula)
            Dim lista As New List(Of String)
            If mat.AlunoComNEE Then lista.Add("Com necessidades educativas específicas")
            ' ReduzTurma is compared with 1, while the other flags are read as booleans.
            If mat.ReduzTurma = 1 Then lista.Add("Redutor de turma")
            If mat.AlunoPIEF Then lista.Add("Em PIEF")
            If mat.AlunoComEnsinoArticulado Then lista.Add("Em ensino articulado")
            If mat.CurriculoAlternativo Then lista.Add("Com currículo alternativo")
            If mat.Cei Then lista.Add("Com CEI")
            If mat.NaoSujeitoAvaliacao Then lista.Add("Não sujeito a avaliação")
            If mat.DelegadoTurma Then lista.Add("Delegado")
            If mat.SubdelegadoTurma Then lista.Add("Subdelegado")

            Return String.Join(vbNewLine, lista)
        End Function
        ''' <summary>
        ''' Linhas de matrículas de um grupo de disciplinas. Inclui a Fk_GrupoOpcaoDisciplinar e valores das alíneas
        ''' </summary>
        Public Function DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioAnual(pksDisciplinas As IEnumerable(Of Integer), pksMatriculas As IEnumerable(Of Integer), pkTurma As Integer) As DataTable
            Dim us As New GLOBAL_.UtilService
            ' c1 and c2 use the same aliases (Fk_Matricula, Fk_Disciplina, ValorNota1P, and so on)
            ' so that the two result tables line up by column name when merged.
            Dim c1 As String = (LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula, " _
                & MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina, " _
                & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar, " _
                & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " Fk_TipoDisciplina, " _
                & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & ", ")
            Dim c2 = AdicaoCurriculoAluno.Columns.Fk_Matricula & " AS Fk_Matricula, " _
                & AdicaoCurriculoAluno.Columns.Fk_Disciplina & " AS Fk_Disciplina, " _
                & AdicaoCurriculoAluno.Columns.Fk_Avaliacao & " AS Fk_Avaliacao, "
            c1 &= String.Join(", ",
                LinhaMatriculaNota.Columns.Nota1P & " ValorNota1P" _
                , LinhaMatriculaNota.Columns.Nota1PDescricao & " DescricaoNota1P" _
                , LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " Fk_Alinea1P" _
                , LinhaMatriculaNota.Columns.Nota2P & " ValorNota2P" _
                , LinhaMatriculaNota.Columns.Nota2PDescricao & " DescricaoNota2P" _
                , LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " Fk_Alinea2P" _
                , LinhaMatriculaNota.Columns.Nota3P & " ValorNota3P" _
                , LinhaMatriculaNota.Columns.Nota3PDescricao & " DescricaoNota3P" _
                , LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " Fk_Alinea3P" _
                , LinhaMatriculaNotasSecundario.Columns.Nota_Cif & " CIF" _
                , LinhaMatriculaNotasSecundario.Columns.NotaCF & " CF"
                )
            c2 &= String.Join(", ",
                AdicaoCurriculoAluno.Columns.Nota1P & " ValorNota1P" _
                , AdicaoCurriculoAluno.Columns.Nota1PDescricao & " DescricaoNota1P" _
                , AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo & " Fk_Alinea1P" _
                , AdicaoCurriculoAluno.Columns.Nota2P & " ValorNota2P" _
                , AdicaoCurriculoAluno.Columns.Nota2PDescricao & " DescricaoNota2P" _
                , AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo & " Fk_Alinea2P" _
                , AdicaoCurriculoAluno.Columns.Nota3P & " ValorNota3P" _
                , AdicaoCurriculoAluno.Columns.Nota3PDescricao & " DescricaoNota3P" _
                , AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo & " Fk_Alinea3P"
                )
            ' Curriculum lines reach the discipline through the shift offer, the curricular offer
            ' and the curricular matrix. The distribution join, with its year equal to the class's
            ' year, keeps only the matrix rows for that class's year. Lines with situation 5 are
            ' excluded, and the grade tables are LEFT JOINed so that lines without grades still
            ' appear with NULL values.
            Dim select1 As String = _
                "SELECT DISTINCT " & c1 & " " _
                & "FROM " & Tables.LinhaMatricula & " " _
                & "JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " " _
                & "JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " " _
                & "JOIN " & Tables.Turma & " ON " & OfertaCurricular.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma & " " _
                & "JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " " _
                & "JOIN " & Tables.DistribuicaoCurricular & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " " _
                & "LEFT JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " " _
                & "LEFT JOIN " & Tables.LinhaMatriculaNotasSecundario & " ON " & LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas & " = " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " " _
                & "LEFT JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn.QualifiedName & " " _
                & "WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") & " " _
                & "AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") & " " _
                & "AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5  " _
                & "AND " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " = " & Turma.Fk_AnoColumn.QualifiedName & " " _
                & "AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma"
            Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, select1, SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            '2. Buscar adições de disciplinas já com as notas na própria linha
            Dim select2 As String = "SELECT " & c2 & " FROM " & Tables.AdicaoCurriculoAluno & " WHERE " & AdicaoCurriculoAluno.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") & " AND " & AdicaoCurriculoAluno.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "")
            ' Added disciplines already carry their grades on their own row. They have no type,
            ' note key, CIF or CF, so after the merge those cells are DBNull in their rows.
            Dim adi = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, select2, SQL.EmptyParam)
            ' The group column is added before the merge so that the added-discipline rows have a
            ' Fk_GrupoOpcaoDisciplinar value alongside the curriculum rows.
            adi.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Integer))
            adi = us.SetValueToCellsOn(adi, "", "Fk_GrupoOpcaoDisciplinar # 0")
            ' With no primary key on dt, Merge appends the rows of adi. Columns that exist only in
            ' adi, such as Fk_Avaliacao, are added to dt.
            dt.Merge(adi)

            dt.Columns.Add("ValorAlinea1P", GetType(String))
            dt.Columns.Add("DescricaoAlinea1P", GetType(String))
            dt.Columns.Add("ValorAlinea2P", GetType(String))
            dt.Columns.Add("DescricaoAlinea2P", GetType(String))
            dt.Columns.Add("ValorAlinea3P", GetType(String))
            dt.Columns.Add("DescricaoAlinea3P", GetType(String))
            dt.AcceptChanges()

            ' One lookup per period, built from the distinct sub-item ids present in that period's
            ' column, so each sub-item is resolved once rather than once per row.
            Dim hash1 As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas(DataTables.Distinct(Of Integer)(dt, "Fk_Alinea1P"))
            Dim hash2 As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas(DataTables.Distinct(Of Integer)(dt, "Fk_Alinea2P"))
            Dim hash3 As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas(DataTables.Distinct(Of Integer)(dt, "Fk_Alinea3P"))

            Dim util As New GLOBAL_.UtilService
            For Each row As DataRow In dt.Rows
                ' Missing sub-item and type ids are written back as 0, so callers see 0 instead of
                ' DBNull. A 0 id fills the value and description columns only if 0 is a key in the
                ' lookup; otherwise those cells stay DBNull.
                row("Fk_Alinea1P") = DataRows.Try(row, "Fk_Alinea1P", 0)
                row("Fk_Alinea2P") = DataRows.Try(row, "Fk_Alinea2P", 0)
                row("Fk_Alinea3P") = DataRows.Try(row, "Fk_Alinea3P", 0)
                Dim fka1 As Integer = DataRows.Try(row, "Fk_Alinea1P", 0)
                Dim fka2 As Integer = DataRows.Try(row, "Fk_Alinea2P", 0)
                Dim fka3 As Integer = DataRows.Try(row, "Fk_Alinea3P", 0)
                row("Fk_TipoDisciplina") = DataRows.Try(row, "Fk_TipoDisciplina", 0)

                If hash1.ContainsKey(fka1) Then
                    Dim alinea As TabelaAvaliacaoAlinea = hash1(fka1)
                    row("ValorAlinea1P") = alinea.Valor
                    row("DescricaoAlinea1P") = alinea.Descricao
                End If

                If hash2.ContainsKey(fka2) Then
                    Dim alinea As TabelaAvaliacaoAlinea = hash2(fka2)
                    row("ValorAlinea2P") = alinea.Valor
                    row("DescricaoAlinea2P") = alinea.Descricao
                End If

                If hash3.ContainsKey(fka3) Then
                    Dim alinea As TabelaAvaliacaoAlinea = hash3(fka3)
                    row("ValorAlinea3P") = alinea.Valor
                    row("DescricaoAlinea3P") = alinea.Descricao
                End If
                ' Accepting each row, and then the table, leaves every row Unchanged, so the
                ' returned table reports no pending edits from the filling steps.
                row.AcceptChanges()
            Next
            dt.AcceptChanges()
            Return dt
        End Function

    End Class
End Namespace
