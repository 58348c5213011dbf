' Reads enrolment data for basic education (ensino básico) from the database and reshapes it for
' reports and checks. One function builds a single-row table with a student's module absences and
' per-period grades. Others return active curricular lines as composite "#"-separated keys, find
' the enrolment with no guardian set, read the PIEF, NEE and CEI flags, test or list enrolments
' whose situation is outside an excluded set, and pick the most recent enrolment from a list. Each
' method runs its own query and keeps no state between calls, so they can be called in any order.
Imports InovarDal.Enumerados
Imports Relatorios.Common
Imports InovarDal
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALOPCIONAIS
Imports System.Data.SqlClient
Imports Relatorios.Alunos.Basico.EB04
Imports Relatorios.Alunos.Intercalar.Intercalar
Imports InovarDal.DALIDENT
Imports i9.Services.Models
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>
        ''' Builds a one-row table for one enrolment, module, class and school year. The values are
        ''' collected as strings in a list and added with a single Rows.Add, so the order of the
        ''' adds below must match the order of the columns defined here.
        ''' </summary>
        Function DaFaltasENotasAlunoEB015eEB012ModulosPrfij(pkMatricula As Integer, pkTurma As Integer, pkDisciplina As Integer, anoLectivo As Integer) As DataTable
            Dim util As New GLOBAL_.UtilService
            Dim dt As New DataTable
            ' FT is the total of the two counted absence types. FI holds type 1 and FJ holds type
            ' 4, as filled from the counts further down.
            dt.Columns.Add("FT", GetType(Integer))
            dt.Columns.Add("FI", GetType(Integer))
            dt.Columns.Add("FJ", GetType(Integer))
            ' Each of the three periods gets a key, grade and description column, in the same
            ' order the period loop appends its values.
            For i As Integer = 1 To 3
                dt.Columns.Add("PK_Avaliacao" & i & "P", GetType(Integer))
                dt.Columns.Add("Notas" & i & "P", GetType(String))
                dt.Columns.Add("Descricao" & i & "P", GetType(String))
            Next
            ' Receives the key of the module grade line that was read. It stays unset when no
            ' grade row exists, because that branch adds only twelve values.
            dt.Columns.Add("ID_LMN", GetType(Integer))
            dt.AcceptChanges()

            ' Follows enrolment to module line, module grade line, turn offer, modular offer,
            ' modular matrix and class. The aliases FK_Avaliacao{n}Periodo and FK_Alinea{n}Periodo
            ' are read by name further down. pkDisciplina is matched against the module key, and
            ' pkTurma against the modular offer's class.
            Dim sqlText As String = DB.Select("DISTINCT " & LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo, LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo & " FK_Avaliacao1Periodo", LinhaMatriculaNotasModulo.Columns.Fk_Alinea1Periodo & " FK_Alinea1Periodo", LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo & " FK_Avaliacao2Periodo", LinhaMatriculaNotasModulo.Columns.Fk_Alinea2Periodo & " FK_Alinea2Periodo", LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo & " FK_Avaliacao3Periodo", LinhaMatriculaNotasModulo.Columns.Fk_Alinea3Periodo & " FK_Alinea3Periodo", MatrizModular.Columns.Fk_Modulo, Matricula.Columns.Pk_Matricula, DALENSINOBASICO.OfertaModular.Fk_TurmaColumn.QualifiedName, LinhaMatriculaModulo.Columns.TransitaAno & " TransitaAno", Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema).InnerJoin(LinhaMatriculaModulo.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(LinhaMatriculaNotasModulo.Fk_LinhaMatriculaModuloColumn, LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn).InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement() & " WHERE " & Matricula.Columns.Pk_Matricula & " = @pkMatricula AND " & Tables.OfertaModular & "." & OfertaModular.Columns.Fk_Turma & " = @pkTurma AND " & MatrizModular.Columns.Fk_Modulo & " = @pkDisciplina AND " & Turma.Columns.AnoLectivo & " = @anoLectivo"
            Dim dtNotas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText, SQL.Parameter(Of Integer)("pkMatricula", pkMatricula), SQL.Parameter(Of Integer)("pkTurma", pkTurma), SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))

            ' The absence window covers the whole school year: for anoLectivo N it runs from 1
            ' September of N to 31 August of N+1.
            Dim InicioPrimeiroPeriodo As DateTime = New Date(anoLectivo, 9, 1)
            Dim FimTerceiroPeriodo As DateTime = New Date(anoLectivo + 1, 8, 31)
            Dim dtFaltas As New DataTable
            ' Counts absences of types 1 and 4 only, grouped by type, so the result has at most
            ' one row per type. It filters by enrolment, module and date, not by class.
            sqlText = "SELECT COUNT(" & MatriculaFaltaModulo.Columns.Fk_TipoFalta & ") AS Faltas, " & MatriculaFaltaModulo.Columns.Fk_TipoFalta & " AS Fk_TipoFalta FROM " & Tables.MatriculaFaltaModulo & " JOIN " & Tables.LinhaMatriculaModulo & " ON " & MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo & " = " & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " JOIN " & Tables.OfertaTurnoModulo & " ON " & LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo & " = " & OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " JOIN " & Tables.OfertaModular & " ON " & OfertaTurnoModulo.Columns.Fk_OfertaModular & " = " & OfertaModular.Columns.Pk_OfertaModular & " JOIN " & Tables.MatrizModular & " ON " & OfertaModular.Columns.Fk_MatrizModular & " = " & MatrizModular.Columns.Pk_MatrizModular & " WHERE " & LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " = @pkMatricula AND " & MatrizModular.Fk_ModuloColumn.QualifiedName & " = @pkDisciplina AND " & MatriculaFaltaModulo.Columns.DataFalta & " BETWEEN CONVERT(DATETIME, @inicio1P, 105) AND CONVERT(DATETIME, @fim3P, 105) AND " & MatriculaFaltaModulo.Columns.Fk_TipoFalta & " IN (1, 4) GROUP BY " & MatriculaFaltaModulo.Columns.Fk_TipoFalta
            dtFaltas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText, SQL.Parameter(Of Integer)("pkMatricula", pkMatricula), SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina), SQL.Parameter(Of Date)("inicio1P", InicioPrimeiroPeriodo.Date), SQL.Parameter(Of Date)("fim3P", FimTerceiroPeriodo.Date))
            dtFaltas.AcceptChanges()

            dtNotas.AcceptChanges()
            Dim lpks As New List(Of Integer)
            Dim lpksALineas As New List(Of Integer)
            For i As Integer = 1 To 3
                ' Keys from every row and period are gathered first so that each lookup table
                ' below is built with one call instead of once per period.
                lpks.AddRange(dtNotas.Distinct(Of Integer)("FK_Avaliacao" & i & "Periodo"))
                lpksALineas.AddRange(dtNotas.Distinct(Of Integer)("FK_Alinea" & i & "Periodo"))
            Next

            ' Lookup tables indexed by key further down, giving Valor and Descricao for
            ' quantitative grades and for qualitative items.
            Dim hashAvaliacao = UtilService.HashAvaliacaoQuantitativaQualitativa(lpks)
            Dim hashAlineas = UtilService.HashAvaliacaoAlineas(lpksALineas)

            Dim dr As DataRow

            Dim lsvalores As New List(Of String)

            'Numero de faltas
            Dim NumFaltasNInjustificadas = dtFaltas.Select("Fk_TipoFalta = 1").Sum(Function(x) x.Try("Faltas", 0))
            Dim NumFaltasJustificadas = dtFaltas.Select("Fk_TipoFalta = 4").Sum(Function(x) x.Try("Faltas", 0))

            ' The order is total, unjustified, justified. For example, 3 type-1 and 2 type-4
            ' absences give "5", "3", "2".
            lsvalores.Add((NumFaltasJustificadas + NumFaltasNInjustificadas).ToString)
            lsvalores.Add(NumFaltasNInjustificadas.ToString)
            lsvalores.Add(NumFaltasJustificadas.ToString)

            ' With no grade row, each period gets key "0" and "--" for both grade and description.
            ' ID_LMN is left unset.
            If dtNotas.Rows.Count = 0 Then
                lsvalores.Add("0")
                lsvalores.Add("--")
                lsvalores.Add("--")
                lsvalores.Add("0")
                lsvalores.Add("--")
                lsvalores.Add("--")
                lsvalores.Add("0")
                lsvalores.Add("--")
                lsvalores.Add("--")
            Else
                ' Only the first row is used, even if the DISTINCT query returned several.
                dr = dtNotas.Rows(0)
                For i As Integer = 1 To 3
                    ' If both keys for a period are 0, the grade stays "--" and the description
                    ' stays empty.
                    Dim notasQuantitativas = "--"
                    Dim notaDescricao = ""
                    ' A null key becomes 0, which the checks below treat as "no grade".
                    Dim pkAvQQ As Integer = util.TryGetValue(Of Integer)(dr("FK_Avaliacao" & i & "Periodo"), 0)
                    Dim pkALinea As Integer = util.TryGetValue(Of Integer)(dr("FK_Alinea" & i & "Periodo"), 0)
                    'Quantitativa
                    If pkAvQQ = 0 Then
                        'qualitativa
                        If pkALinea <> 0 Then
                            ' The qualitative item is used only when there is no quantitative
                            ' grade. Its key must exist in hashAlineas for the indexer to succeed.
                            notasQuantitativas = hashAlineas(pkALinea).Valor
                            notaDescricao = hashAlineas(pkALinea).Descricao
                        End If
                    Else
                        ' A quantitative grade takes precedence over any qualitative item recorded
                        ' for the same period.
                        notasQuantitativas = hashAvaliacao(pkAvQQ).Valor
                        notaDescricao = hashAvaliacao(pkAvQQ).Descricao
                    End If
                    ' Writes the key that supplied the grade. For example, quantitative 0 and item
                    ' 7 give "7", and both 0 give "0".
                    lsvalores.Add(CStr(If(pkAvQQ = 0, pkALinea, pkAvQQ)))
                    lsvalores.Add(notasQuantitativas)
                    lsvalores.Add(notaDescricao)
                Next
                ' Appended last so that it lands in ID_LMN.
                lsvalores.Add(dr.Try(LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo))
            End If
            ' String values are converted to the Integer column types when the row is added, so
            ' the count columns must hold numeric text.
            dt.Rows.Add(lsvalores.ToArray)
            dt.AcceptChanges()
            Return dt
        End Function


        ''' <summary>
        ''' Retorna lista de todas linhas matricula ativa
        ''' </summary>
        ''' <param name="lpksMatriculas">pk Matriculas</param>
        ''' <param name="lpksDisciplinas">pk Disciplinas</param>
        Function DaLinhaMatriculaAtiva(lpksMatriculas As List(Of Integer), lpksDisciplinas As List(Of Integer)) As List(Of String)
            Dim lresultado As New List(Of String)

            ' Follows curricular line to turn offer, curricular offer and curricular matrix. It
            ' keeps lines whose enrolment and discipline are in the given lists and whose
            ' situation is 1.
            Dim dt = DB.Select(LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula", MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina") _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(MatrizCurricular.Columns.Fk_Disciplina).In(lpksDisciplinas) _
                .And(LinhaMatricula.Columns.Fk_Matricula).In(lpksMatriculas) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
                .ExecuteDataSet.Tables(0)

            Dim util As New GLOBAL_.UtilService

            For Each dr As DataRow In dt.Rows
                ' Each pair becomes "enrolment#discipline", for example "120#35". A null value
                ' becomes 0. Callers can test membership by building the same string.
                Dim temp As String = dr.Try("Fk_Matricula", 0) & "#" & dr.Try("Fk_Disciplina", 0)
                lresultado.Add(temp)
            Next

            Return lresultado
        End Function

        ''' <summary>
        ''' Retorna lista de todas linhas matricula ativa
        ''' </summary>
        ''' <param name="lpksMatriculas">pk Matriculas</param>
        ''' <param name="lpksDisciplinas">pk Disciplinas</param>
        Function DaLinhaMatriculaAtivaGrupo(lpksMatriculas As List(Of Integer), lpksDisciplinas As List(Of Integer)) As List(Of String)
            Dim lresultado As New List(Of String)

            ' Same query as DaLinhaMatriculaAtiva, plus the matrix's option-group key.
            Dim dt = DB.Select(LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula", MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina", MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Grupo") _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(MatrizCurricular.Columns.Fk_Disciplina).In(lpksDisciplinas) _
                .And(LinhaMatricula.Columns.Fk_Matricula).In(lpksMatriculas) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
                .ExecuteDataSet.Tables(0)

            Dim util As New GLOBAL_.UtilService

            For Each dr As DataRow In dt.Rows
                ' Builds "enrolment#discipline#group", for example "120#35#0" when the group is
                ' null.
                Dim temp As String = dr.Try("Fk_Matricula", 0) & "#" & dr.Try("Fk_Disciplina", 0) & "#" & dr.Try("Grupo", 0)
                lresultado.Add(temp)
            Next

            Return lresultado
        End Function

        ''' <summary>
        ''' Obtem pk da matricula do aluno que não tem EE (Enc. encontro do aluno que não tem EE resposável)
        ''' </summary>
        ''' <param name="IDAluno">Id do aluno</param>
        Public Function GetPKMatriculaAlunoNaoTemEncEducacao(ByVal IDAluno As Integer, ByVal AnoLetivo As Integer) As Integer
            ' Stays 0 when no enrolment qualifies.
            Dim IDMatricula As Integer


            Dim EncEduc As Integer
            ' The guardian column is selected first and the enrolment key second, so the code
            ' below reads them by position 0 and 1. Only enrolments with situation 1 in the given
            ' year's classes are considered.
            Dim ds = DB.Select(Matricula.Columns.Fk_EncarregadoEducacao, Matricula.Columns.Pk_Matricula) _
       .From(Matricula.Schema) _
                 .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                    .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
             .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1) _
         .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
    .ExecuteDataSet()

            ' Only the first row is examined. Its enrolment key is returned when the guardian is
            ' null, 0, a record flagged IsNew, or a record whose Tipo is 0; in every other case
            ' the result is 0.
            If ds.Tables(0).Rows.Count <> 0 Then
                If ds.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                    EncEduc = ds.Tables(0).Rows(0).Item(0)
                    If EncEduc = 0 Then
                        IDMatricula = ds.Tables(0).Rows(0).Item(1)

                    Else        ' Se a matricula já tem Encarregado de educação

                        Dim encEducCount As Integer

                        encEducCount = ds.Tables(0).Rows(0).Item(0)

                        ' Loads the guardian by the key stored on the enrolment. The IsNew branch
                        ' is handled the same as having no guardian.
                        Dim EducParent11 As New EncarregadoEducacao(encEducCount)
                        If EducParent11.IsNew Then
                            IDMatricula = ds.Tables(0).Rows(0).Item(1)
                        Else
                            If EducParent11.Tipo = 0 Then ' Se não estiver marcado como encarregado 

                                IDMatricula = ds.Tables(0).Rows(0).Item(1)
                            End If


                        End If


                    End If
                Else

                    IDMatricula = ds.Tables(0).Rows(0).Item(1)
                End If
            End If
            Return IDMatricula
        End Function

        ''' <summary>
        '''  Verificar se aluno é PIEF
        ''' </summary>
        ''' <param name="idMatricula">Matricula do aluno</param>
        Function CheckAlunoPIEF(ByVal idMatricula As Integer) As Boolean


            ' Returns the PIEF flag column of the given enrolment as a Boolean.
            Return DB.Select(Matricula.Columns.AlunoPIEF).From(Matricula.Schema).Where(Matricula.Pk_MatriculaColumn).IsEqualTo(idMatricula).ExecuteScalar(Of Boolean)
        End Function

        ''' <summary>
        '''  Verificar se aluno é NEE
        ''' </summary>
        ''' <param name="idMatricula">Matricula do aluno</param>
        Function CheckAlunoNEE(ByVal idMatricula As Integer) As Boolean

            ' Returns the NEE flag column of the given enrolment as a Boolean.
            Return DB.Select(Matricula.Columns.AlunoComNEE).From(Matricula.Schema).Where(Matricula.Pk_MatriculaColumn).IsEqualTo(idMatricula).ExecuteScalar(Of Boolean)

        End Function

        Function CheckAlunoCEI(ByVal idMatricula As Integer) As Boolean

            ' Returns the CEI column of the given enrolment as a Boolean.
            Return DB.Select(Matricula.Columns.Cei).From(Matricula.Schema).Where(Matricula.Pk_MatriculaColumn).IsEqualTo(idMatricula).ExecuteScalar(Of Boolean)

        End Function

        Public Function MatriculaAtiva(AnoLetivo As Integer, FkAluno As Integer, sitMatriculas As IEnumerable(Of Integer)) As Boolean

            ' Here "active" means the situation is not in sitMatriculas, so the caller decides
            ' which situations count as inactive. The selected columns are not used; only the row
            ' count is.
            Dim dt = DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Turma, Turma.Columns.Designacao, Turma.Columns.Fk_Ano, Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo).And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(FkAluno).And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(sitMatriculas).ExecuteDataSet.Tables(0)

            ' True when the student has at least one such enrolment in a class of that school
            ' year.
            Return (dt.Rows.Count > 0)

        End Function

        Public Function DaTodasAsMatriculasAtivas(anoLetivo As Integer, sitMatriculas As IEnumerable(Of Integer)) As List(Of DTOMatriculasAtivas)

            ' Same filter as MatriculaAtiva, but for every student in the year.
            Dim dt = DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Turma, Turma.Columns.Designacao, Turma.Columns.Fk_Ano, Matricula.Columns.Fk_EncarregadoEducacao) _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula) _
                .NotIn(sitMatriculas).ExecuteDataSet.Tables(0)

            Dim result As New List(Of DTOMatriculasAtivas)

            For Each dr As DataRow In dt.Rows
                Dim m = dr
                ' Null columns fall back to "" or 0. Each record is tagged as coming from basic
                ' education.
                Dim dto As New DTOMatriculasAtivas With {
                    .Designacao = m.Try(Of String)(Turma.Columns.Designacao, ""),
                    .Fk_Ano = m.Try(Turma.Columns.Fk_Ano, 0),
                    .Fk_Aluno = m.Try(Matricula.Columns.Fk_Aluno, 0),
                    .FK_Turma = m.Try(Matricula.Columns.Fk_Turma, 0),
                    .Pk_Matricula = m.Try(Matricula.Columns.Pk_Matricula, 0),
                    .FK_EncarregadoEducacao = m.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0),
                    .AppOrigem = [Shared].AppItem.EnsinoBasico
                }

                result.Add(dto)
            Next


            Return result
        End Function
        ''' <summary>
        ''' Picks the most recent enrolment among the given keys.
        ''' </summary>
        Public Function GetLastIdMatriculaFromList(lIdsMatricula As List(Of Integer)) As Integer
            ' Returns 0 without querying when the list has no items.
            If Not lIdsMatricula.HasItems() Then Return 0
            ' Sorting by enrolment date, newest first, makes the first element the latest
            ' enrolment. The order among rows with equal dates is not fixed.
            Dim matriculas As MatriculaCollection = DB.Select() _
                                .From(Matricula.Schema) _
                                .Where(Matricula.Columns.Pk_Matricula).In(lIdsMatricula) _
                                .OrderDesc(Matricula.Columns.DataMatricula) _
                                .ExecuteAsCollection(Of MatriculaCollection)()

            ' Returns 0 when none of the keys match a stored enrolment.
            Return If(matriculas IsNot Nothing AndAlso matriculas.FirstOrDefault IsNot Nothing, matriculas.First.Pk_Matricula, 0)

        End Function
    End Class
End Namespace
