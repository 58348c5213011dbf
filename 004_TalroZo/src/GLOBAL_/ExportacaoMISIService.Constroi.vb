' Builds, for one school year, per-enrolment lists of MISI grade rows from two databases: the
' Profissional one and the Recorrente one. Each public method assembles one grouped SQL query from
' the generated DAL table and column names and runs it with the year as a bound parameter. It then
' walks the result enrolment by enrolment, turning each row into a DTOClassificacoesMISI. Both
' methods drop enrolment lines with a non-accepted situation against the same DataMaxima cut-off,
' and both return a dictionary keyed by Fk_Matricula. The Profissional path reads the grade from
' the enrolment line and applies per-student parameter overrides; the Recorrente path looks the
' grade up in the students' habilitações records.
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_.Profissional
Imports InovarDal.SubSonicHelper
Imports ProfissionalDAL = BriteRix.DAL
Imports RecorrenteDAL = InovarRecorrenteDAL.DAL
Imports BasicoDAL = InovarDal.DALENSINOBASICO

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Returns, for each enrolment with lines in an exported class of the given year, its
    ''' exportable discipline rows. Grades appear only when Periodo is 3; any other value yields
    ''' rows with empty grades. DataMaxima is the cut-off used to drop lines whose situation changed
    ''' before it.
    ''' </summary>
    Public Function ConstroiListaNotasProfissional(Periodo As Integer, AnoLectivo As Integer, DataMaxima As Date) As Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
        ' Keyed by Fk_Matricula and filled once per enrolment, thanks to the ContainsKey guard in
        ' the loop.
        Dim Res As New Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
        'Obter as notas dos alunos
        Dim SQL As String = ""
        Dim Util As New UtilService
        ' The select list mixes table-qualified names with bare column names taken from BasicoDAL,
        ' and those bare names must resolve to a single joined table for the query to run. The
        ' aliases Nota, IDMatriz and FK_GrupoOpcaoDisciplinar are the names the loop reads back.
        SQL = "SELECT " & ProfissionalDAL.Tables.Turma & "." & ProfissionalDAL.Turma.Columns.Pk_Turma & ", " _
            & ProfissionalDAL.Tables.LinhaMatricula & "." & ProfissionalDAL.LinhaMatricula.Columns.Fk_Matricula & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.Pk_Disciplina & ", " _
            & ProfissionalDAL.Tables.OfertaCurricular & "." & ProfissionalDAL.OfertaCurricular.Columns.Pk_OfertaCurricular & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.NomeExtenso & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.Cod_Misi & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.ParametroDisciplinaMISI & ", " _
            & ProfissionalDAL.Tables.LinhaMatricula & "." & ProfissionalDAL.LinhaMatricula.Columns.ClassificacaoFinal & " AS Nota, " _
            & ProfissionalDAL.Tables.MatrizCurricular & "." & ProfissionalDAL.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS IDMatriz, " _
            & BasicoDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " _
            & BasicoDAL.LinhaMatricula.Columns.DataSituacao & ", " _
            & ProfissionalDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " FK_GrupoOpcaoDisciplinar "

        ' Inner joins run from class to offer, shift and enrolment line, and from offer through
        ' curricular distribution to matrix entry and discipline. An offer with no enrolled line
        ' or no matrix entry therefore produces no row.
        SQL &= "FROM " & ProfissionalDAL.Tables.Turma & " INNER JOIN " _
        & ProfissionalDAL.Tables.OfertaCurricular & " ON " & ProfissionalDAL.Tables.Turma & "." & ProfissionalDAL.Turma.Columns.Pk_Turma & " = " & ProfissionalDAL.Tables.OfertaCurricular & "." & ProfissionalDAL.OfertaCurricular.Columns.Fk_Turma & " INNER JOIN " _
        & ProfissionalDAL.Tables.OfertaTurno & " ON " & ProfissionalDAL.Tables.OfertaCurricular & "." & ProfissionalDAL.OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & ProfissionalDAL.Tables.OfertaTurno & "." & ProfissionalDAL.OfertaTurno.Columns.Fk_OfertaCurricular & " INNER JOIN " _
        & ProfissionalDAL.Tables.LinhaMatricula & " ON " & ProfissionalDAL.Tables.OfertaTurno & "." & ProfissionalDAL.OfertaTurno.Columns.Pk_OfertaTurno & " = " & ProfissionalDAL.Tables.LinhaMatricula & "." & ProfissionalDAL.LinhaMatricula.Columns.Fk_OfertaTurno & " INNER JOIN " _
        & ProfissionalDAL.Tables.DistribuicaoCurricular & " ON " & ProfissionalDAL.Tables.OfertaCurricular & "." & ProfissionalDAL.OfertaCurricular.Columns.Fk_DistribuicaoCurricular & " = " & ProfissionalDAL.Tables.DistribuicaoCurricular & "." & ProfissionalDAL.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular & " INNER JOIN " _
        & ProfissionalDAL.Tables.MatrizCurricular & " ON " & ProfissionalDAL.Tables.DistribuicaoCurricular & "." & ProfissionalDAL.DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & ProfissionalDAL.Tables.MatrizCurricular & "." & ProfissionalDAL.MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN " _
        & ProfissionalDAL.Tables.Disciplina & " ON " & ProfissionalDAL.Tables.MatrizCurricular & "." & ProfissionalDAL.MatrizCurricular.Columns.Fk_Disciplina & " = " & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.Pk_Disciplina & " "

        ' Only classes of the requested year that carry a non-zero export flag, and offers with
        ' non-zero CargaHoraria, qualify.
        SQL &= "WHERE " _
            & "(" & ProfissionalDAL.Tables.Turma & "." & ProfissionalDAL.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " _
            & "(" & ProfissionalDAL.Turma.Columns.ExportarTurmaParaMISI & " <> 0) AND " _
            & "(" & ProfissionalDAL.Tables.OfertaCurricular & "." & ProfissionalDAL.OfertaCurricular.Columns.CargaHoraria & " <> 0) "

        ' Every selected expression is repeated here, so the grouping acts as a DISTINCT that
        ' collapses identical rows reached through several joins. A column added to the SELECT
        ' must also be added here, or the query fails.
        SQL &= "GROUP BY " & ProfissionalDAL.Tables.Turma & "." & ProfissionalDAL.Turma.Columns.Pk_Turma & ", " _
            & ProfissionalDAL.Tables.LinhaMatricula & "." & ProfissionalDAL.LinhaMatricula.Columns.Fk_Matricula & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.Pk_Disciplina & ", " _
            & ProfissionalDAL.Tables.OfertaCurricular & "." & ProfissionalDAL.OfertaCurricular.Columns.Pk_OfertaCurricular & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.NomeExtenso & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.Cod_Misi & ", " _
            & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.ParametroDisciplinaMISI & ", " _
            & ProfissionalDAL.Tables.LinhaMatricula & "." & ProfissionalDAL.LinhaMatricula.Columns.ClassificacaoFinal & ", " _
            & ProfissionalDAL.MatrizCurricular.Columns.Pk_MatrizCurricular & ", " _
            & BasicoDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " _
            & BasicoDAL.LinhaMatricula.Columns.DataSituacao & ", " _
            & ProfissionalDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " "

        ' Rows without an enrolment are removed, and so are rows whose Cod_Misi is 0 or NULL,
        ' because NULL <> 0 does not evaluate to true in SQL.
        SQL &= "HAVING (NOT (" & ProfissionalDAL.Tables.LinhaMatricula & "." & ProfissionalDAL.LinhaMatricula.Columns.Fk_Matricula & " IS NULL)) AND " _
            & "(" & ProfissionalDAL.Tables.Disciplina & "." & ProfissionalDAL.Disciplina.Columns.Cod_Misi & " <> 0)"

        ' Runs on the Profissional provider connection with @AnoLectivo bound as an integer
        ' parameter.
        Dim DT As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.[Profissional], SQL _
                                        , MilaLia.Core.SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))

        ' One call fetches the per-student MISI parameter overrides for every distinct class in
        ' the result, so the loop searches this list in memory instead of querying per row.
        Dim DTParam As List(Of DALDTOs.DTODisciplinaTurmaMISIAluno_Simple) = New ProfissionalMisiService().GetParametroDisciplinaTurmaMISIAluno(Data.DataTables.Distinct(DT, "PK_Turma"))

        ' The first row seen for an enrolment triggers processing of all that enrolment's rows
        ' through DT.Select. Its later rows are then skipped by the ContainsKey check.
        For Each R As DataRow In DT.Rows
            If Not Res.ContainsKey(R("Fk_Matricula")) Then
                Dim LTemp As New List(Of DALDTOs.DTOClassificacoesMISI)
                Dim NumeroMatricula As Integer = Data.DataRows.Try(R, "FK_Matricula", 0)

                For Each Rlinhas In DT.Select("FK_Matricula = " & NumeroMatricula & "")

                    Dim IDTurma As Integer = Data.DataRows.Try(Rlinhas, "Pk_Turma", 0)
                    Dim CodigoDisciplina As String = "0"
                    Dim parametroMISI As String = ""
                    Dim NotaFinal As String = ""
                    Dim NotaMISI As String = ""


                    If Rlinhas("Cod_Misi") IsNot DBNull.Value Then CodigoDisciplina = Rlinhas("Cod_Misi")
                    If Rlinhas("ParametroDisciplinaMISI") IsNot DBNull.Value Then parametroMISI = Rlinhas("ParametroDisciplinaMISI")

                    Dim IDMatriz As Integer = Data.DataRows.Try(Rlinhas, "IDMatriz", 0)
                    ' An override must match class, enrolment and matrix entry together;
                    ' FirstOrDefault takes the first of several matches and gives Nothing when
                    ' there is none.
                    Dim v As DALDTOs.DTODisciplinaTurmaMISIAluno_Simple = DTParam.FirstOrDefault(Function(dd) dd._Fk_Turma = IDTurma AndAlso dd._Fk_Matricula = NumeroMatricula AndAlso dd._Fk_MatrizCurricular = IDMatriz)
                    ' The override replaces the discipline's default parameter only when its
                    ' trimmed name is longer than 3 characters. For example, "ABCD" wins, while
                    ' "AB " or an empty name keeps the value from ParametroDisciplinaMISI.
                    If v IsNot Nothing AndAlso Trim(v._NomeParametro).Length > 3 Then
                        parametroMISI = v._NomeParametro
                    End If


                    ' With Periodo 3, the final classification becomes NotaMISI; otherwise
                    ' NotaMISI stays empty and the line is still exported with its discipline
                    ' data.
                    If Periodo = 3 Then
                        If Rlinhas("Nota") IsNot DBNull.Value Then NotaMISI = Rlinhas("Nota")
                    End If

                    '09-09-2021 - 24923
                    Dim PermiteExportarLinhaMatricula As Boolean = True
                    ' A line whose situation is null or 1 is always kept. Any other situation
                    ' drops the line when DataSituacao is null or earlier than DataMaxima. For
                    ' example, with DataMaxima on day 30, a situation dated day 15 drops the line,
                    ' while one dated day 30 or day 40 keeps it.
                    If Rlinhas("FK_SituacaoMatricula") IsNot DBNull.Value Then
                        If Rlinhas("FK_SituacaoMatricula") <> 1 Then ' Matriculado
                            If Rlinhas("DataSituacao") IsNot DBNull.Value Then
                                If DataMaxima > UtilService.CDateMinha(Rlinhas("DataSituacao")) Then
                                    PermiteExportarLinhaMatricula = False
                                End If
                            Else
                                PermiteExportarLinhaMatricula = False
                            End If
                        End If
                    End If

                    If PermiteExportarLinhaMatricula Then
                        ' Arguments are positional: class, discipline, matrix entry, name, MISI
                        ' code and parameter, then NotaFinal (always empty on this path), NotaMISI
                        ' in three later slots, and finally the option group id, read with 0 as
                        ' fallback. CStr on a null NomeExtenso raises an exception, so each
                        ' exported discipline needs a name.
                        LTemp.Add(New DALDTOs.DTOClassificacoesMISI(IDTurma,
                                                                True,
                                                                CInt(Rlinhas("PK_Disciplina")),
                                                                IDMatriz,
                                                                CStr(Rlinhas("NomeExtenso")),
                                                                CodigoDisciplina,
                                                                parametroMISI,
                                                                NotaFinal,
                                                                0, "", NotaMISI,
                                                                NotaMISI, True, False, NotaMISI, Data.DataRows.Try(Rlinhas, "FK_GrupoOpcaoDisciplinar", 0)))
                    End If
                Next
                ' The entry is added even when every line was dropped, so each enrolment returned
                ' by the query appears with a possibly empty list.
                Res.Add(R("FK_Matricula"), LTemp)
            End If

        Next
        Return Res
    End Function


    ''' <summary>
    ''' Builds the same per-enrolment dictionary from the Recorrente database for the given year.
    ''' Unlike the Profissional path, it applies no export flag, CargaHoraria or Cod_Misi filter. It
    ''' joins the matrix entry directly from the curricular offer and takes grades from the
    ''' students' habilitações instead of the enrolment line.
    ''' </summary>
    Public Function ConstroiListaNotasRecorrente(Periodo As Integer, AnoLectivo As Integer, DataMaxima As Date) As Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
        Dim Res As New Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
        'Obter as notas dos alunos
        Dim SQL As String = ""
        Dim Util As New UtilService
        ' Fk_Aluno comes through the extra join to Matricula; together with the discipline and the
        ' matrix entry's option group, it forms the key used to find a grade in the habilitações.
        SQL = "SELECT " & RecorrenteDAL.Tables.Turma & "." & RecorrenteDAL.Turma.Columns.Pk_Turma & ", " _
            & RecorrenteDAL.Tables.LinhaMatricula & "." & RecorrenteDAL.LinhaMatricula.Columns.Fk_Matricula & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.Pk_Disciplina & ", " _
            & RecorrenteDAL.Tables.MatrizCurricular & "." & RecorrenteDAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " _
            & RecorrenteDAL.Tables.OfertaCurricular & "." & RecorrenteDAL.OfertaCurricular.Columns.Pk_OfertaCurricular & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.NomeExtenso & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.Cod_Misi & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.ParametroDisciplinaMISI & ", " _
            & RecorrenteDAL.Tables.MatrizCurricular & "." & RecorrenteDAL.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS IDMatriz, " _
            & RecorrenteDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " _
            & RecorrenteDAL.LinhaMatricula.Columns.DataSituacao & ", " _
            & RecorrenteDAL.Matricula.Columns.Fk_Aluno

        ' Matricula is joined on the line's Fk_Matricula, so a line without a matching Matricula
        ' row yields no result row.
        SQL &= " FROM " & RecorrenteDAL.Tables.Turma & " INNER JOIN " _
        & RecorrenteDAL.Tables.OfertaCurricular & " ON " & RecorrenteDAL.Tables.Turma & "." & RecorrenteDAL.Turma.Columns.Pk_Turma & " = " & RecorrenteDAL.Tables.OfertaCurricular & "." & RecorrenteDAL.OfertaCurricular.Columns.Fk_Turma & " INNER JOIN " _
        & RecorrenteDAL.Tables.OfertaTurno & " ON " & RecorrenteDAL.Tables.OfertaCurricular & "." & RecorrenteDAL.OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & RecorrenteDAL.Tables.OfertaTurno & "." & RecorrenteDAL.OfertaTurno.Columns.Fk_OfertaCurricular & " INNER JOIN " _
        & RecorrenteDAL.Tables.LinhaMatricula & " ON " & RecorrenteDAL.Tables.OfertaTurno & "." & RecorrenteDAL.OfertaTurno.Columns.Pk_OfertaTurno & " = " & RecorrenteDAL.Tables.LinhaMatricula & "." & RecorrenteDAL.LinhaMatricula.Columns.Fk_OfertaTurno & " INNER JOIN " _
        & RecorrenteDAL.Tables.Matricula & " ON " & RecorrenteDAL.Tables.LinhaMatricula & "." & RecorrenteDAL.LinhaMatricula.Columns.Fk_Matricula & " = " & RecorrenteDAL.Tables.Matricula & "." & RecorrenteDAL.Matricula.Columns.Pk_Matricula & " INNER JOIN " _
        & RecorrenteDAL.Tables.MatrizCurricular & " ON " & RecorrenteDAL.Tables.OfertaCurricular & "." & RecorrenteDAL.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & RecorrenteDAL.Tables.MatrizCurricular & "." & RecorrenteDAL.MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN " _
        & RecorrenteDAL.Tables.Disciplina & " ON " & RecorrenteDAL.Tables.MatrizCurricular & "." & RecorrenteDAL.MatrizCurricular.Columns.Fk_Disciplina & " = " & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.Pk_Disciplina & " "


        ' Only the school year filters rows here.
        SQL &= "WHERE " _
            & "(" & RecorrenteDAL.Tables.Turma & "." & RecorrenteDAL.Turma.Columns.AnoLectivo & " = @AnoLectivo) "

        ' Uses the same DISTINCT-style grouping as the Profissional query, so every selected
        ' column must be listed here too.
        SQL &= "GROUP BY " & RecorrenteDAL.Tables.Turma & "." & RecorrenteDAL.Turma.Columns.Pk_Turma & ", " _
            & RecorrenteDAL.Tables.LinhaMatricula & "." & RecorrenteDAL.LinhaMatricula.Columns.Fk_Matricula & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.Pk_Disciplina & ", " _
            & RecorrenteDAL.Tables.MatrizCurricular & "." & RecorrenteDAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " _
            & RecorrenteDAL.Tables.OfertaCurricular & "." & RecorrenteDAL.OfertaCurricular.Columns.Pk_OfertaCurricular & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.NomeExtenso & ", " _
             & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.Cod_Misi & ", " _
            & RecorrenteDAL.Tables.Disciplina & "." & RecorrenteDAL.Disciplina.Columns.ParametroDisciplinaMISI & ", " _
            & RecorrenteDAL.Tables.MatrizCurricular & "." & RecorrenteDAL.MatrizCurricular.Columns.Pk_MatrizCurricular & ", " _
            & RecorrenteDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " _
            & RecorrenteDAL.LinhaMatricula.Columns.DataSituacao & ", " _
            & RecorrenteDAL.Matricula.Columns.Fk_Aluno

        ' Only lines without an enrolment are removed. Disciplines with a zero or null Cod_Misi
        ' stay and reach the DTO with their own code, or with "0" when it is null.
        SQL &= " HAVING (NOT (" & RecorrenteDAL.Tables.LinhaMatricula & "." & RecorrenteDAL.LinhaMatricula.Columns.Fk_Matricula & " IS NULL)) "

        ' Uses the default connection string of the SubSonicProviderInovarRecorrente provider
        ' instead of the ConnString helper used by the Profissional method.
        Dim DT As DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderInovarRecorrente").DefaultConnectionString, SQL _
                                        , MilaLia.Core.SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))


        ' Distinct students feed the habilitações query, while distinct enrolments drive the
        ' output loop, so each enrolment in DT gets exactly one dictionary entry.
        Dim ListaAlunos As List(Of Integer) = Data.DataTables.Distinct(DT, RecorrenteDAL.Matricula.Columns.Fk_Aluno)
        Dim ListaMatriculas As List(Of Integer) = Data.DataTables.Distinct(DT, RecorrenteDAL.LinhaMatricula.Columns.Fk_Matricula)
        ' One query loads the classification per student, discipline and option group from every
        ' habilitações record of those students, leaving out zero classifications. DISTINCT merges
        ' repeats of the same four values.
        Dim DTHabilitacoes As DataTable = RecorrenteDAL.DB.Select("DISTINCT " & RecorrenteDAL.HabilitacoesRecorrente.Columns.Fk_Aluno,
                                                                  RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.Fk_Disciplina,
                                                                  RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.Fk_GrupoOpcaoDisciplina,
                                                                  RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.ClassificacaoFinal) _
                                            .From(RecorrenteDAL.HabilitacoesRecorrente.Schema) _
                                            .InnerJoin(RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Fk_HabilitacoesRecorrenteColumn, RecorrenteDAL.HabilitacoesRecorrente.Pk_HabilitacoesRecorrenteColumn) _
                                            .Where(RecorrenteDAL.HabilitacoesRecorrente.Columns.Fk_Aluno).In(ListaAlunos) _
                                            .And(RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.ClassificacaoFinal).IsNotEqualTo(0) _
                                            .ExecuteDataSet().Tables(0)

        For Each P In ListaMatriculas
            Dim LTemp As New List(Of DALDTOs.DTOClassificacoesMISI)
            For Each Rlinhas In DT.Select("FK_Matricula = " & P)
                Dim IDDisciplina As Integer = Rlinhas(RecorrenteDAL.Disciplina.Columns.Pk_Disciplina)
                ' A null option group becomes 0, so the lookup below then matches habilitações
                ' rows whose option group is 0.
                Dim IDGrupoOpcao As Integer = Data.DataRows.Try(Rlinhas, RecorrenteDAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim IDAluno As Integer = Rlinhas(RecorrenteDAL.Matricula.Columns.Fk_Aluno)

                Dim CodigoDisciplina As String = "0"
                Dim ParametroDisciplinaMISI As String = ""
                Dim ClassificacaoFinal As String = ""
                Dim NotaFinal As String = ""

                If Rlinhas("Cod_Misi") IsNot DBNull.Value Then CodigoDisciplina = Rlinhas("Cod_Misi")
                If Rlinhas("ParametroDisciplinaMISI") IsNot DBNull.Value Then ParametroDisciplinaMISI = Rlinhas("ParametroDisciplinaMISI")


                ' Student, discipline and option group must all match. A grade held for the same
                ' discipline under another option group is not used.
                Dim drHC() As DataRow = DTHabilitacoes.Select(RecorrenteDAL.HabilitacoesRecorrente.Columns.Fk_Aluno & " = " & IDAluno & " AND " &
                                                              RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.Fk_Disciplina & " = " & IDDisciplina & " AND " &
                                                              RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.Fk_GrupoOpcaoDisciplina & " = " & IDGrupoOpcao)

                ' Only the first matching row is read. If several distinct grades exist for the
                ' same combination, the one taken depends on the row order Select returns. Without
                ' a match, ClassificacaoFinal stays empty.
                If drHC.Length > 0 Then
                    Dim NotaHC As Integer = drHC(0)(RecorrenteDAL.HabilitacoesRecorrenteDisciplina.Columns.ClassificacaoFinal)
                    ' The integer grade becomes the string stored in the DTO through
                    ' Util.IfZeroReturnEmptyValue.
                    ClassificacaoFinal = Util.IfZeroReturnEmptyValue(NotaHC)
                End If

                Dim PermiteExportarLinhaMatricula As Boolean = True


                ' Applies the same date cut-off as the Profissional path, except that situations
                ' 1, 6 and 7 are all kept regardless of date. A line with situation 6 dated before
                ' DataMaxima is exported, while a line with situation 2 and the same date is
                ' dropped.
                If Rlinhas("FK_SituacaoMatricula") IsNot DBNull.Value Then
                    If Not {1, 6, 7}.Contains(CInt(Rlinhas("FK_SituacaoMatricula"))) Then
                        If Rlinhas("DataSituacao") IsNot DBNull.Value Then
                            If DataMaxima > UtilService.CDateMinha(Rlinhas("DataSituacao")) Then
                                PermiteExportarLinhaMatricula = False
                            End If
                        Else
                            PermiteExportarLinhaMatricula = False
                        End If
                    End If
                End If

                If PermiteExportarLinhaMatricula Then
                    ' ClassificacaoFinal fills the slot where the Profissional path passes its
                    ' empty NotaFinal, and the local NotaFinal, always empty, fills the three
                    ' slots that carry NotaMISI there. Pk_Turma is passed as an Object and
                    ' converted implicitly to the parameter type.
                    LTemp.Add(New DALDTOs.DTOClassificacoesMISI(Rlinhas("Pk_Turma"),
                                                              True,
                                                              CInt(Rlinhas("PK_Disciplina")),
                                                              CInt(Rlinhas("IDMatriz")),
                                                              CStr(Rlinhas("NomeExtenso")),
                                                              CodigoDisciplina,
                                                              ParametroDisciplinaMISI,
                                                              ClassificacaoFinal,
                                                              0, "", NotaFinal,
                                                              NotaFinal, True, False, NotaFinal, IDGrupoOpcao))
                End If
            Next
            ' Each id is added once because ListaMatriculas is distinct. An enrolment whose lines
            ' were all dropped still gets an entry with an empty list.
            Res.Add(P, LTemp)
        Next



        Return Res
    End Function

End Class


End Namespace
