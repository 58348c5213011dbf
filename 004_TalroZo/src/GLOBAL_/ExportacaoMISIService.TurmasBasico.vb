' Builds the list of class records for a MISI export of the basic-education data, each with its
' school code, its director's NumeroContribuinte and a list of subject/teacher entries. A single
' function does the work. It loads school, professor and year lookups once. It then runs one
' aggregated SQL query of teacher workload per class, subject and curriculum matrix, and drops the
' rows whose matrix was not selected. Finally it queries the classes themselves and builds one DTO
' per class, taking subject MISI codes from a separately loaded set of DisciplinaTurmaMISI rows
' flagged for export.
Imports InovarDal
Imports galnevex.Services
Imports SubSonic
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.ConstantesGlobais
Imports TalroZo.EnsinoBasico

Namespace GLOBAL_
    Partial Public Class ExportacaoMISIService

#Region "Funções auxiliares"

        ''' <summary>
        ''' The dictionary's keys are class ids and each value lists the matrix ids to export for
        ''' that class. AnoLectivo filters both SQL queries. A class appears in the result only if
        ''' it has at least one Matricula row, belongs to that year and has Fk_Ano of 5 or more.
        ''' </summary>
        Public Function DaListaTurmasExportarMISI_Basico(AnoLectivo As Integer, ListaTurmasMatrizBasicoExportar As Dictionary(Of Integer, List(Of Integer))) As List(Of DTOTurmaMISI)

            Dim res As New List(Of DTOTurmaMISI)
            Dim _TurmaService As New TalroZo.EnsinoBasico.TurmaService
            Dim _UtilService As New UtilService

            ' These lookups are loaded in full once and then searched in memory with Find for
            ' every class and teacher, so no query runs per row.
            Dim ListaEscolasAgrupamentoIDENT = New EscolasAgrupamentoCollection().Load().GetList()
            Dim ListaProfessoresIDENT = New ProfessorCollection().Load().GetList()
            Dim ListaAnosIDENT = New NomeAnoEscolarCollection().Load().GetList()

            Dim _ListaTurmasMatrizBasicoExportar As List(Of Integer) = New List(Of Integer)
            ' The list starts with -1 so the IN clause is never empty; keys 12 and 15 give "(-1,
            ' 12, 15)", and an empty dictionary gives "(-1)".
            Dim ListaTurmasString As String = "(-1"

            For Each Turma As Integer In ListaTurmasMatrizBasicoExportar.Keys
                If Not _ListaTurmasMatrizBasicoExportar.Contains(Turma) Then
                    _ListaTurmasMatrizBasicoExportar.Add(Turma)
                End If
                ListaTurmasString &= ", " & Turma
            Next

            If _ListaTurmasMatrizBasicoExportar.Count = 0 Then
                _ListaTurmasMatrizBasicoExportar.Add(0) 'se não houver turmas selecionadas , adiciona um valor 0, para não dar erro de sql.
            End If

            ListaTurmasString &= ")"


            ' Every DisciplinaTurmaMISI row with ExportarParaMISI non-zero is loaded without any
            ' class or year filter; it is filtered in memory later by FK_Turma and
            ' FK_MatrizCurricular.
            Dim ListaDisciplinasTurmasMISI = DB.Select().From(DALENSINOBASICO.DisciplinaTurmaMISI.Schema).Where(DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsNotEqualTo(0).ExecuteDataSet

            ' The join chain goes Turma, OfertaCurricular, OfertaTurno, MatrizCurricular,
            ' Disciplina, OfertaProfessor, with a left join to ProfessorCargaHorarium. The
            ' generated text is then extended by hand.
            Dim qrDP As String = DB.Select(Turma.Columns.Pk_Turma & " AS IDTurma", Disciplina.Columns.Pk_Disciplina & " AS IDDisciplina", Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & " AS IDProfessor", Turma.Columns.Fk_Escola & " AS IDEscola", Turma.Columns.Designacao & " AS Designacao", "SUM(" & ProfessorCargaHorarium.Columns.CargaHoraria & ") AS Tempos", MatrizCurricular.Columns.Pk_MatrizCurricular & " AS IDMatriz").From(Turma.Schema).
                InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                LeftOuterJoin(ProfessorCargaHorarium.Fk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                BuildSqlStatement()
            ' This is appended straight after the generated joins, so it extends the left join's
            ' condition and a workload row must belong to the same professor. Because it sits in
            ' the join condition rather than in WHERE, teachers without workload rows are kept
            ' with a null Tempos.
            qrDP &= " AND " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & " = " & Tables.ProfessorCargaHorarium & "." & ProfessorCargaHorarium.Columns.Fk_Professor & " "
            ' Class ids are inlined from ListaTurmasString, the year is passed as the @AnoLectivo
            ' parameter, and only active OfertaProfessor rows are kept.
            qrDP &= "WHERE (" & Turma.Columns.Pk_Turma & " In " & ListaTurmasString & ") AND (" & Tables.Turma & "." & Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Activo & " <> 0) "

            ' Grouping on class, subject, professor, school, name and matrix sums CargaHoraria
            ' into Tempos, giving one row per teacher per subject and matrix.
            qrDP &= "GROUP BY " & Turma.Columns.Pk_Turma & ", " & Disciplina.Columns.Pk_Disciplina & ", " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & ", "
            qrDP &= Turma.Columns.Fk_Escola & ", " & Turma.Columns.Designacao & ", " & MatrizCurricular.Columns.Pk_MatrizCurricular

            Dim ListaProfessoresService As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qrDP, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))

            ' This removes rows whose matrix is not selected for their class. For example, if
            ' class 12 maps to [3, 7], a row for class 12 with IDMatriz 9 is removed; a class with
            ' an empty list loses all its rows.
            For Each Turma As Integer In ListaTurmasMatrizBasicoExportar.Keys

                Dim DRMatrizes() As DataRow = ListaProfessoresService.Select("IDTurma = " & Turma & "")

                For Each DRAux As DataRow In DRMatrizes

                    If Not ListaTurmasMatrizBasicoExportar(Turma).Contains(CInt(DRAux("IDMatriz"))) Then
                        ListaProfessoresService.Rows.Remove(DRAux)
                    End If

                Next

                ' Pending changes are committed before the next class's Select runs on the same
                ' table.
                ListaProfessoresService.AcceptChanges()
            Next


            ' Grouping on the class columns after joining Matricula yields one row per class with
            ' at least one enrolment. The In clause uses the list that holds 0 when nothing was
            ' selected, and results are ordered by Fk_Ano.
            Dim ListaTurmas = DB.Select(New Aggregate(Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                        New Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, "DirectorTurma", AggregateFunction.GroupBy),
                                        New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                                        New Aggregate(Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                                        New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                                        New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema).
                                        InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                        Where(Turma.Columns.Pk_Turma).In(_ListaTurmasMatrizBasicoExportar).
                                        And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                                        And(Turma.Columns.Fk_Ano).IsGreaterThanOrEqualTo(5).
                                        OrderAsc(Turma.Columns.Fk_Ano).
                                        ExecuteDataSet()

            For Each dr As System.Data.DataRow In ListaTurmas.Tables(0).Rows
                '-----------------------------
                'Turma

                Dim CodigoEstabelecimentoMISI As String = "0"
                ' Both codes stay "0" when the school or the director is missing or not found in
                ' the lookups.
                Dim CodigoProfessorMISI As String = "0"

                Dim CodigoAnoMISI As String = ""
                Dim CodigoTurmaMISI As String = ""

                Dim NomeTurma As String = ""
                Dim NomeEscola As String = ""

                Dim IDAno As Integer = 0

                If Not dr("IDAno") Is DBNull.Value Then IDAno = dr("IDAno")
                If Not dr("Designacao") Is DBNull.Value Then NomeTurma = dr("Designacao")

                ' The class name is rewritten afterwards by DaNomeTurmaPeloAno from the year id
                ' and the school year.
                CodigoTurmaMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, dr("IDTurma"), False, False, False)

                NomeTurma = DaNomeTurmaPeloAno(IDAno, NomeTurma, AnoLectivo)

                Dim IDEscola As Integer = dr("IDEscola")

                If IDEscola <> 0 Then
                    ' The school is matched on FkEstabelecimento and the first match is used; with
                    ' no match the code stays "0" and the name stays empty.
                    Dim _EscolaAgrupamento As EscolasAgrupamento = ListaEscolasAgrupamentoIDENT.Find(Function(x) x.FkEstabelecimento = IDEscola)
                    If _EscolaAgrupamento IsNot Nothing Then
                        CodigoEstabelecimentoMISI = _EscolaAgrupamento.CodigoEscolaMISI
                        NomeEscola = _EscolaAgrupamento.NomeEscola
                    End If
                End If

                Dim IDProfessorDirTurma As Integer = 0

                If Not dr("DirectorTurma") Is DBNull.Value Then IDProfessorDirTurma = dr("DirectorTurma")

                If IDProfessorDirTurma <> 0 Then
                    ' The director's NumeroContribuinte is sent as the class's professor code.
                    Dim _Prof As Professor = ListaProfessoresIDENT.Find(Function(x) x.IDProfessor = IDProfessorDirTurma)
                    If _Prof IsNot Nothing Then
                        CodigoProfessorMISI = _Prof.NumeroContribuinte
                    End If
                End If

                '-----------------------------
                'Listar disciplinas/professores


                Dim _ListaDP As New List(Of DTODisciplinaProfessorTurmaMISI)
                ' _LIstaAux holds "professor#matrix" keys so a teacher is listed once per matrix.
                ' _ListaMatrizes marks matrices already handled, because DRMatrizes has one row
                ' per teacher and the inner Select already covers every teacher of that matrix.
                ' For example, matrix 3 with teachers 40 and 41 gives two rows here: the first row
                ' adds both teachers and the second is skipped.
                Dim _LIstaAux As New List(Of String)
                Dim _ListaMatrizes As New List(Of Integer)

                Dim DRMatrizes() As DataRow = ListaProfessoresService.Select("IDTurma = " & CInt(dr("IDTurma")) & "")


                For Each drMatriz As DataRow In DRMatrizes

                    If Not _ListaMatrizes.Contains(drMatriz("IDMatriz")) Then

                        Dim drProf() As DataRow = ListaProfessoresService.Select("IDTurma = " & CInt(dr("IDTurma")) & " AND IDMatriz = " & CInt(drMatriz("IDMatriz")))

                        For Each drP As DataRow In drProf

                            If Not _LIstaAux.Contains(CStr(drP("IDProfessor")) & "#" & CStr(drMatriz("IDMatriz"))) Then

                                Dim NumeroContribuinte As String = "0"
                                Dim ExternoEscola As Boolean = False

                                Dim _IDProfessor As Integer = drP("IDProfessor")

                                If _IDProfessor <> 0 Then

                                    Dim _Prof As Professor = ListaProfessoresIDENT.Find(Function(x) x.IDProfessor = _IDProfessor)

                                    If _Prof IsNot Nothing Then
                                        NumeroContribuinte = _Prof.NumeroContribuinte
                                        ' ExternoEscola is only taken when the professor record
                                        ' has a value; otherwise it stays False.
                                        If _Prof.ProfessorExternoEscolaHasValue Then
                                            ExternoEscola = _Prof.ProfessorExternoEscola
                                        End If
                                    End If

                                End If

                                Dim _Tempos As Double = 0
                                Dim _CodigoMISI As Integer = 0
                                Dim _CodigoParametro As String = ""

                                ' Tempos is null when the left join found no workload row for this
                                ' teacher, and it is then exported as 0.
                                If Not drP("Tempos") Is DBNull.Value Then _Tempos = drP("Tempos")

                                Dim DRDisciplinas = ListaDisciplinasTurmasMISI.Tables(0).Select("FK_Turma = " & CInt(dr("IDTurma")) & " AND FK_MatrizCurricular = " & CInt(drMatriz("IDMatriz")))

                                ' If several flagged rows match, the last non-null value of each
                                ' column wins. If none match, the code stays 0 and the parameter
                                ' stays empty.
                                For Each Disciplina As DataRow In DRDisciplinas
                                    If Not Disciplina("CodigoMISI") Is DBNull.Value Then _CodigoMISI = Disciplina("CodigoMISI")
                                    If Not Disciplina("ParametroDisciplinaMISI") Is DBNull.Value Then _CodigoParametro = Disciplina("ParametroDisciplinaMISI")
                                Next

                                _ListaDP.Add(New DTODisciplinaProfessorTurmaMISI(drP("IDDisciplina"), _CodigoMISI, _CodigoParametro, _IDProfessor, NumeroContribuinte, _Tempos, ExternoEscola, 0))

                            End If

                            ' The key is recorded after the check, so later rows for the same
                            ' teacher and matrix are skipped.
                            _LIstaAux.Add(CStr(drP("IDProfessor")) & "#" & CStr(drMatriz("IDMatriz")))

                        Next

                    End If

                    _ListaMatrizes.Add(drMatriz("IDMatriz"))

                Next

                ' IDEscola and IDAno are passed straight from the class row, not from the lookups.
                res.Add(New DTOTurmaMISI(dr("IDTurma"), CodigoTurmaMISI, dr("IDEscola"), CodigoEstabelecimentoMISI, CodigoProfessorMISI, dr("IDAno"), NomeTurma, NomeEscola, _ListaDP))

            Next

            Return res

        End Function

#End Region


    End Class

End Namespace
