' Builds the absence lists, course structure codes, school codes and class codes used for the MISI
' export. Each absence builder runs an aggregate SQL query against the basic, professional or
' recurrent database. It then scans the resulting DataTable with DataTable.Select and produces a
' dictionary keyed by enrolment, holding one list of DTOFaltasMISI per enrolment. The period of
' each absence comes from the P1 to P3 start and end dates of the school year record.
' ConstroiCodigoTurmaParaMISI first calls a builder that fills a shared UtilXml dictionary, then
' reads the class code from it, so that call order must be kept.
Imports System.Linq
Imports TalroZo.IDENT
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports System.Collections.Generic
Imports System.Xml
Imports InovarDal.DALMISI
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_

    ''' <summary>
    ''' Serviço que permite a exportação organizada em XML para o MISI.
    ''' </summary>
    Partial Public Class ExportacaoMISIService

        ''' <summary>
        ''' Returns, for each basic-education enrolment, one DTO per discipline per period, holding
        ''' the counts of absence types 1 and 4. The same grouped query runs three times, once per
        ''' period, and the three results are merged into a single table. That table is then
        ''' regrouped in memory by enrolment, period and discipline.
        ''' </summary>
        Public Function ConstroiListaFaltasBasico(ByVal AnoLectivo As Integer) As Dictionary(Of Integer, List(Of DTOFaltasMISI))

            Dim ListaFaltasEscola As New Dictionary(Of Integer, List(Of DTOFaltasMISI))()

            ' The school year is loaded by its Ano column here. The professional and recurrent
            ' builders instead resolve its primary key through AnoLectivoService for a given
            ' school.
            Dim dto = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, AnoLectivo)
            Dim AnoLectivoP1DataInicio = dto.P1DataInicio
            Dim AnoLectivoP1DataFim = dto.P1DataFim
            Dim AnoLectivoP2DataInicio = dto.P2DataInicio
            Dim AnoLectivoP2DataFim = dto.P2DataFim
            Dim AnoLectivoP3DataInicio = dto.P3DataInicio
            Dim AnoLectivoP3DataFim = dto.P3DataFim


            ' Placeholder {0} becomes a literal Periodo column value and {1} becomes the
            ' date-range condition. Rows are grouped by absence type, enrolment, discipline and
            ' matrix, so Faltas is the number of absence records in each group. The query keeps
            ' only types 1 and 4 and drops classes whose Fk_Ano is 14, 15 or 16.
            Dim qSQL = "SELECT COUNT(" & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ") AS Faltas, " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta, " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " AS Fk_Matricula, " & DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " AS Fk_Disciplina, " & DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " AS IDMatriz, {0} AS Periodo FROM " & DALENSINOBASICO.Tables.Turma & " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " JOIN " & DALENSINOBASICO.Tables.MatriculaFaltum & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " WHERE " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo AND " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4) AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " NOT IN (14, 15, 16) AND {1} GROUP BY " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ", " & DALENSINOBASICO.Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & ", " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & ", " & DALENSINOBASICO.Tables.OfertaCurricular & "." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular

            Dim us As New UtilService()

            ' SQLIsBetweenParam builds the DataFalta condition from the two parameter names. Those
            ' names must match the SQL.Parameter names passed in the next call, and each period
            ' uses its own pair.
            Dim query = String.Format(qSQL, "1", us.SQLIsBetweenParam(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "dataInicio1P", "dataTermo1P"))
            Dim TabelaBasico1P = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("AnoLectivo", AnoLectivo), SQL.Parameter("dataInicio1P", AnoLectivoP1DataInicio.Date), SQL.Parameter("dataTermo1P", AnoLectivoP1DataFim.Date))

            query = String.Format(qSQL, "2", us.SQLIsBetweenParam(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "dataInicio2P", "dataTermo2P"))
            ' The period 2 rows are merged into the period 1 table, so one table ends up holding
            ' all three periods, told apart by the Periodo column.
            TabelaBasico1P.Merge(SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("AnoLectivo", AnoLectivo), SQL.Parameter("dataInicio2P", AnoLectivoP2DataInicio.Date), SQL.Parameter("dataTermo2P", AnoLectivoP2DataFim.Date)))

            query = String.Format(qSQL, "3", us.SQLIsBetweenParam(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "dataInicio3P", "dataTermo3P"))
            TabelaBasico1P.Merge(SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("AnoLectivo", AnoLectivo), SQL.Parameter("dataInicio3P", AnoLectivoP3DataInicio.Date), SQL.Parameter("dataTermo3P", AnoLectivoP3DataFim.Date)))
            ' Marks the merged rows as unchanged; from here on the table is only read.
            TabelaBasico1P.AcceptChanges()

            Dim IDMatricula As Integer
            Dim FiltroAux As String
            For Each drBasico As System.Data.DataRow In TabelaBasico1P.Rows
                ' The first row seen for an enrolment builds that enrolment's whole list across
                ' all periods. Any later row for the same enrolment falls into the Else branch and
                ' is skipped.
                IDMatricula = CInt(drBasico("Fk_Matricula"))


                If Not ListaFaltasEscola.ContainsKey(IDMatricula) Then

                    Dim AuxListaFaltasEscola As New List(Of DTOFaltasMISI)

                    'Este ciclo é relativo aos períodos: 1 , 2 e 3
                    For Periodo As Integer = 1 To 3
                        ' DataTable expression filter built from integers, e.g. enrolment 120 in
                        ' period 2 gives "Fk_Matricula = 120 AND Periodo = 2".
                        FiltroAux = "Fk_Matricula = " & IDMatricula & " AND Periodo = " & Periodo
                        ' The filtered rows hold one row per absence type and matrix for each
                        ' discipline. A discipline can therefore appear more than once, and this
                        ' set keeps it to one DTO per discipline per period.
                        Dim DisciplinasVistas As New HashSet(Of Integer)

                        For Each drBasico_Disciplina In TabelaBasico1P.Select(FiltroAux)
                            If Not DisciplinasVistas.Add(CInt(drBasico_Disciplina("FK_Disciplina"))) Then Continue For
                            ' Keys 1 and 4 are seeded with zero so that the += below never hits a
                            ' missing key. The query only returns those two types, and a type with
                            ' no rows stays at 0.
                            Dim ListaAuxFaltas As New Dictionary(Of Integer, Integer)
                            ListaAuxFaltas(1) = 0
                            ListaAuxFaltas(4) = 0

                            ' Adds up every row of this discipline in the period, including rows
                            ' under different matrices. Example: rows (type 1, 3) and (type 4, 5)
                            ' give ListaAuxFaltas(1)=3 and ListaAuxFaltas(4)=5. Try falls back to
                            ' 0 when a value is missing.
                            For Each dr In TabelaBasico1P.Select(FiltroAux & " AND Fk_Disciplina = " & drBasico_Disciplina.Try("Fk_Disciplina", 0))
                                ListaAuxFaltas(dr.Try("Fk_TipoFalta", 0)) += dr.Try("Faltas", 0)
                            Next

                            ' The type 4 total is passed before the type 1 total, the same order
                            ' the other builders use for TotalFaltasP and TotalFaltasJ. The matrix
                            ' comes from the first row seen for this discipline. The
                            ' line-of-enrolment argument is 0 here.
                            AuxListaFaltasEscola.Add(New DTOFaltasMISI(0, True, 0, CInt(drBasico_Disciplina("FK_Disciplina")), CInt(drBasico_Disciplina("IDMatriz")), ListaAuxFaltas(4), ListaAuxFaltas(1), Periodo))
                        Next drBasico_Disciplina

                    Next Periodo
                    ' Enrolments with no type 1 or 4 absences in any period never get a key in the
                    ' dictionary.
                    ListaFaltasEscola(IDMatricula) = AuxListaFaltasEscola

                Else
                    'Por outra turma
                    Continue For
                End If


            Next drBasico

            Return ListaFaltasEscola

        End Function

        ''' <summary>
        ''' Builds the same enrolment-keyed absence lists from the professional database. It uses a
        ''' single query over the whole year and assigns each absence date to a period in code. Only
        ''' classes whose ExportarTurmaParaMISI is nonzero are included.
        ''' </summary>
        Public Function ConstroiListaFaltasProfissional(ByVal IDEscola As Integer, AnoLectivo As Integer) As Dictionary(Of Integer, List(Of DTOFaltasMISI))

            Dim ListaFaltasEscola As New Dictionary(Of Integer, List(Of DTOFaltasMISI))()
            Dim US As New UtilService()
            Dim ANS As New EnsinoBasico.AnoLectivoService()

            ' The primary key of the school year is resolved from the school and the year number,
            ' and the period dates are then read from that record.
            Dim PkAnoLectivo As Integer = ANS.DaPKAnoLectivoAno(IDEscola, AnoLectivo)
            Dim dto = New [DALIDENT].AnoLectivo(PkAnoLectivo)
            Dim AnoLectivoP1DataInicio = dto.P1DataInicio
            Dim AnoLectivoP1DataFim = dto.P1DataFim
            Dim AnoLectivoP2DataInicio = dto.P2DataInicio
            Dim AnoLectivoP2DataFim = dto.P2DataFim
            Dim AnoLectivoP3DataInicio = dto.P3DataInicio
            Dim AnoLectivoP3DataFim = dto.P3DataFim


            ' Grouping includes DataFalta, so each row is one date for one absence type, enrolment
            ' line, discipline and matrix. TotalDias counts the joined absence-time records for
            ' that date.
            Dim qSQL As String

            '1P: 1ºPeríodo
            '2P: 2ºPeríodo
            '3P: 3ºPeríodo

            qSQL = "SELECT " & BriteRix.DAL.Tables.TempoTipoFaltum & ".FK_TipoFalta, " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".DataFalta, COUNT(" & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".DataFalta) AS TotalDias, " & BriteRix.DAL.Tables.LinhaMatricula & ".FK_Matricula, " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".FK_LinhaMatricula, " & BriteRix.DAL.Tables.MatrizCurricular & ".FK_Disciplina, " & BriteRix.DAL.Tables.MatrizCurricular & ".PK_MatrizCurricular "
            qSQL &= "FROM " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & " INNER JOIN "
            qSQL &= BriteRix.DAL.Tables.TempoTipoFaltum & " ON " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".PK_LinhaMatriculaFalta = " & BriteRix.DAL.Tables.TempoTipoFaltum & ".FK_LinhaMatriculaFalta INNER JOIN "
            qSQL &= BriteRix.DAL.Tables.LinhaMatricula & " ON " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".FK_LinhaMatricula = " & BriteRix.DAL.Tables.LinhaMatricula & ".PK_LinhaMatricula INNER JOIN "
            qSQL &= BriteRix.DAL.Tables.OfertaTurno & " ON " & BriteRix.DAL.Tables.LinhaMatricula & ".FK_OfertaTurno = " & BriteRix.DAL.Tables.OfertaTurno & ".PK_OfertaTurno INNER JOIN "
            qSQL &= BriteRix.DAL.Tables.OfertaCurricular & " ON " & BriteRix.DAL.Tables.OfertaTurno & ".FK_OfertaCurricular = " & BriteRix.DAL.Tables.OfertaCurricular & ".PK_OfertaCurricular INNER JOIN "
            ' In this database the matrix is reached through DistribuicaoCurricular. The recurrent
            ' query joins MatrizCurricular directly from OfertaCurricular.
            qSQL &= BriteRix.DAL.Tables.DistribuicaoCurricular & " ON " & BriteRix.DAL.Tables.OfertaCurricular & ".FK_DistribuicaoCurricular = " & BriteRix.DAL.Tables.DistribuicaoCurricular & ".PK_DistribuicaoCurricular INNER JOIN "
            qSQL &= BriteRix.DAL.Tables.MatrizCurricular & " ON " & BriteRix.DAL.Tables.DistribuicaoCurricular & ".FK_MatrizCurricular = " & BriteRix.DAL.Tables.MatrizCurricular & ".PK_MatrizCurricular INNER JOIN "
            qSQL &= BriteRix.DAL.Tables.Turma & " ON " & BriteRix.DAL.Tables.OfertaCurricular & ".FK_Turma = " & BriteRix.DAL.Tables.Turma & ".PK_Turma "
            qSQL &= "WHERE (" & BriteRix.DAL.Tables.Turma & ".AnoLectivo = @AnoLectivo) AND (" & BriteRix.DAL.Turma.Columns.ExportarTurmaParaMISI & " <> 0) "
            qSQL &= "GROUP BY " & BriteRix.DAL.Tables.TempoTipoFaltum & ".FK_TipoFalta, " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".DataFalta, " & BriteRix.DAL.Tables.LinhaMatricula & ".FK_Matricula, " & BriteRix.DAL.Tables.LinhaMatriculaFaltum & ".FK_LinhaMatricula, " & BriteRix.DAL.Tables.MatrizCurricular & ".FK_Disciplina, " & BriteRix.DAL.Tables.MatrizCurricular & ".PK_MatrizCurricular "
            ' The filter is applied to a grouping column, so it keeps only the groups of types 1
            ' and 4.
            qSQL &= "HAVING (" & BriteRix.DAL.Tables.TempoTipoFaltum & ".FK_TipoFalta IN (1, 4)) "

            Dim TabelaProfissional = SQL.Q(ConnString.SubsonicProviderHelpers.Profissional, qSQL, SQL.Parameter("@AnoLectivo", AnoLectivo))

            Dim DataFalta As Date
            Dim FiltroAux As String
            Dim TotalFaltasP, TotalFaltasJ As Integer
            Dim IDPeriodo As Integer
            Dim AuxListaFaltasEscola As List(Of DTOFaltasMISI)

            For Each drProfissional As DataRow In TabelaProfissional.Rows

                ' Only the first row of each enrolment triggers building its list; later rows of
                ' that enrolment are skipped.
                If Not ListaFaltasEscola.ContainsKey(CInt(drProfissional("FK_Matricula"))) Then

                    AuxListaFaltasEscola = New List(Of DTOFaltasMISI)

                    FiltroAux = "FK_Matricula = " & CInt(drProfissional("FK_Matricula")) & ""


                    ' There is no per-discipline merging here: each row, meaning one date and one
                    ' type, becomes its own DTO. A discipline can therefore appear many times
                    ' within a period.
                    For Each drProfissional_Disciplina As DataRow In TabelaProfissional.Select(FiltroAux)

                        TotalFaltasP = 0
                        TotalFaltasJ = 0
                        IDPeriodo = 0

                        ' The date is read back through its string form by CDateMinha before it is
                        ' compared with the period boundaries.
                        DataFalta = UtilService.CDateMinha(CStr(drProfissional_Disciplina("DataFalta")))

                        ' Both ends of each range are inclusive. Any date outside the P1 and P2
                        ' ranges is labelled period 3, including dates outside P3 itself. Example:
                        ' a date equal to P2DataFim gives 2, and the next day gives 3.
                        If DataFalta >= AnoLectivoP1DataInicio And DataFalta <= AnoLectivoP1DataFim Then
                            IDPeriodo = 1
                        ElseIf DataFalta >= AnoLectivoP2DataInicio And DataFalta <= AnoLectivoP2DataFim Then
                            IDPeriodo = 2
                        Else
                            IDPeriodo = 3
                        End If

                        ' Each row has a single absence type, so at most one of TotalFaltasJ (type
                        ' 1) or TotalFaltasP (type 4) is nonzero per DTO. Both are reset to 0 for
                        ' every row.
                        If CInt(drProfissional_Disciplina("FK_TipoFalta")) = 1 Then
                            TotalFaltasJ = CInt(drProfissional_Disciplina("TotalDias"))
                        End If
                        If CInt(drProfissional_Disciplina("FK_TipoFalta")) = 4 Then
                            TotalFaltasP = CInt(drProfissional_Disciplina("TotalDias"))
                        End If
                        ' Unlike the basic builder, the enrolment line id is passed as the third
                        ' argument.
                        AuxListaFaltasEscola.Add(New DTOFaltasMISI(0, True, CInt(drProfissional_Disciplina("FK_LinhaMatricula")), CInt(drProfissional_Disciplina("FK_Disciplina")), CInt(drProfissional_Disciplina("PK_MatrizCurricular")), TotalFaltasP, TotalFaltasJ, IDPeriodo))
                    Next drProfissional_Disciplina

                    ' Add cannot hit a duplicate key, because the ContainsKey check above guards
                    ' it.
                    ListaFaltasEscola.Add(CInt(drProfissional("FK_Matricula")), AuxListaFaltasEscola)

                Else
                    Continue For
                End If


            Next drProfissional

            Return ListaFaltasEscola

        End Function

        ''' <summary>
        ''' Same algorithm as the professional builder, run against the InovarRecorrente provider.
        ''' It has no ExportarTurmaParaMISI filter, and MatrizCurricular is joined directly from
        ''' OfertaCurricular.
        ''' </summary>
        Public Function ConstroiListaFaltasRecorrente(ByVal IDEscola As Integer, AnoLectivo As Integer) As Dictionary(Of Integer, List(Of DTOFaltasMISI))

            Dim ListaFaltasEscola As New Dictionary(Of Integer, List(Of DTOFaltasMISI))()
            Dim US As New UtilService()
            Dim ANS As New EnsinoBasico.AnoLectivoService()

            Dim PkAnoLectivo As Integer = ANS.DaPKAnoLectivoAno(IDEscola, AnoLectivo)
            Dim dto = New [DALIDENT].AnoLectivo(PkAnoLectivo)
            Dim AnoLectivoP1DataInicio = dto.P1DataInicio
            Dim AnoLectivoP1DataFim = dto.P1DataFim
            Dim AnoLectivoP2DataInicio = dto.P2DataInicio
            Dim AnoLectivoP2DataFim = dto.P2DataFim
            Dim AnoLectivoP3DataInicio = dto.P3DataInicio
            Dim AnoLectivoP3DataFim = dto.P3DataFim


            Dim qSQL As String

            '1P: 1ºPeríodo
            '2P: 2ºPeríodo
            '3P: 3ºPeríodo

            qSQL = "SELECT " & InovarRecorrenteDAL.DAL.Tables.TempoTipoFaltum & ".FK_TipoFalta, " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".DataFalta, COUNT(" & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".DataFalta) AS TotalDias, " & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & ".FK_Matricula, " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".FK_LinhaMatricula, " & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & ".FK_Disciplina, " & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & ".PK_MatrizCurricular "
            qSQL &= "FROM " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & " INNER JOIN "
            qSQL &= InovarRecorrenteDAL.DAL.Tables.TempoTipoFaltum & " ON " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".PK_LinhaMatriculaFalta = " & InovarRecorrenteDAL.DAL.Tables.TempoTipoFaltum & ".FK_LinhaMatriculaFalta INNER JOIN "
            qSQL &= InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & " ON " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".FK_LinhaMatricula = " & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & ".PK_LinhaMatricula INNER JOIN "
            qSQL &= InovarRecorrenteDAL.DAL.Tables.OfertaTurno & " ON " & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & ".FK_OfertaTurno = " & InovarRecorrenteDAL.DAL.Tables.OfertaTurno & ".PK_OfertaTurno INNER JOIN "
            qSQL &= InovarRecorrenteDAL.DAL.Tables.OfertaCurricular & " ON " & InovarRecorrenteDAL.DAL.Tables.OfertaTurno & ".FK_OfertaCurricular = " & InovarRecorrenteDAL.DAL.Tables.OfertaCurricular & ".PK_OfertaCurricular INNER JOIN "
            qSQL &= InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & " ON " & InovarRecorrenteDAL.DAL.Tables.OfertaCurricular & ".FK_MatrizCurricular = " & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & ".PK_MatrizCurricular INNER JOIN "
            qSQL &= InovarRecorrenteDAL.DAL.Tables.Turma & " ON " & InovarRecorrenteDAL.DAL.Tables.OfertaCurricular & ".FK_Turma = " & InovarRecorrenteDAL.DAL.Tables.Turma & ".PK_Turma "
            qSQL &= "WHERE (" & InovarRecorrenteDAL.DAL.Tables.Turma & ".AnoLectivo = @AnoLectivo) "
            qSQL &= "GROUP BY " & InovarRecorrenteDAL.DAL.Tables.TempoTipoFaltum & ".FK_TipoFalta, " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".DataFalta, " & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & ".FK_Matricula, " & InovarRecorrenteDAL.DAL.Tables.LinhaMatriculaFaltum & ".FK_LinhaMatricula, " & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & ".FK_Disciplina, " & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & ".PK_MatrizCurricular "
            qSQL &= "HAVING (" & InovarRecorrenteDAL.DAL.Tables.TempoTipoFaltum & ".FK_TipoFalta IN (1, 4)) "

            ' The connection string is taken from the SubSonic DataService instance registered
            ' under the provider name "SubSonicProviderInovarRecorrente".
            Dim TabelaRecorrente = SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderInovarRecorrente").DefaultConnectionString, qSQL, SQL.Parameter("AnoLectivo", AnoLectivo))

            Dim DataFalta As Date
            Dim FiltroAux As String
            Dim TotalFaltasP, TotalFaltasJ As Integer
            Dim IDPeriodo As Integer
            Dim AuxListaFaltasEscola As List(Of DTOFaltasMISI)

            For Each drRecorrentes As DataRow In TabelaRecorrente.Rows

                ' The first row per enrolment builds its complete list from all of that
                ' enrolment's rows; repeated enrolments are skipped.
                If Not ListaFaltasEscola.ContainsKey(CInt(drRecorrentes("FK_Matricula"))) Then

                    AuxListaFaltasEscola = New List(Of DTOFaltasMISI)

                    FiltroAux = "FK_Matricula = " & CInt(drRecorrentes("FK_Matricula")) & ""


                    For Each drRecorrentes_Disciplina As DataRow In TabelaRecorrente.Select(FiltroAux)

                        TotalFaltasP = 0
                        TotalFaltasJ = 0
                        IDPeriodo = 0

                        DataFalta = UtilService.CDateMinha(CStr(drRecorrentes_Disciplina("DataFalta")))

                        ' Same inclusive range test as the professional builder: any date outside
                        ' P1 and P2 is placed in period 3.
                        If DataFalta >= AnoLectivoP1DataInicio And DataFalta <= AnoLectivoP1DataFim Then
                            IDPeriodo = 1
                        ElseIf DataFalta >= AnoLectivoP2DataInicio And DataFalta <= AnoLectivoP2DataFim Then
                            IDPeriodo = 2
                        Else
                            IDPeriodo = 3
                        End If

                        If CInt(drRecorrentes_Disciplina("FK_TipoFalta")) = 1 Then
                            TotalFaltasJ = CInt(drRecorrentes_Disciplina("TotalDias"))
                        End If
                        If CInt(drRecorrentes_Disciplina("FK_TipoFalta")) = 4 Then
                            TotalFaltasP = CInt(drRecorrentes_Disciplina("TotalDias"))
                        End If
                        ' One DTO per grouped row, carrying the enrolment line, discipline,
                        ' matrix, the type 4 and type 1 counts, and the derived period.
                        AuxListaFaltasEscola.Add(New DTOFaltasMISI(0, True, CInt(drRecorrentes_Disciplina("FK_LinhaMatricula")), CInt(drRecorrentes_Disciplina("FK_Disciplina")), CInt(drRecorrentes_Disciplina("PK_MatrizCurricular")), TotalFaltasP, TotalFaltasJ, IDPeriodo))
                    Next drRecorrentes_Disciplina

                    ListaFaltasEscola.Add(CInt(drRecorrentes("FK_Matricula")), AuxListaFaltasEscola)

                Else
                    Continue For
                End If


            Next drRecorrentes

            Return ListaFaltasEscola

        End Function

        ''' <summary>
        ''' Returns three integers: a level code, the MISI course code, and a year number taken from
        ''' the year name. The defaults are {0, 0, 1}. Each position is overwritten only when the
        ''' matching data is found.
        ''' </summary>
        Public Function Da_Tipo_Curso_CEF(ByVal IDTurma As Integer) As List(Of Integer)

            Dim ListaEstruturaCodigo As List(Of Integer) = New List(Of Integer)({0, 0, 1})
            Dim ObjTurma = New DALENSINOBASICO.Turma(IDTurma)
            Dim ObjNomeAno = New DALIDENT.NomeAnoEscolar(ObjTurma.Fk_Ano)
            ' The year position is replaced only when the year name record exists and its
            ' Designacao is numeric, e.g. Designacao "8" gives 8.
            If Not ObjNomeAno.IsNew Then
                If IsNumeric(ObjNomeAno.Designacao) Then
                    ListaEstruturaCodigo(2) = CInt(ObjNomeAno.Designacao)
                End If
            End If

            ' Finds the courses behind the class's curricular offerings through their matrices.
            ' Only the first returned row is used below.
            Dim tbCursos As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Curso.Columns.Pk_Curso & " Pk_Curso", DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino").From(DALENSINOBASICO.OfertaCurricular.Schema).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).In(IDTurma).ExecuteDataSet().Tables(0)

            ' A class with no offering returns the defaults, plus the year number if one was set
            ' above.
            If tbCursos.Rows.Count = 0 Then
                Return ListaEstruturaCodigo
            End If

            ' Level mapping: 14 or 15 gives 1, 16 gives 2, 17 gives 3, 23 gives 5, 24 gives 6 and
            ' 25 gives 8. Any other level leaves 0. Example: level 16 with Designacao "8" yields
            ' {2, course code, 8}.
            Select Case CInt(tbCursos.Rows(0)("Fk_NivelEnsino"))
                Case 14, 15   '1º ciclo
                    ListaEstruturaCodigo(0) = 1
                Case 16
                    ListaEstruturaCodigo(0) = 2
                Case 17
                    ListaEstruturaCodigo(0) = 3
                Case 23
                    ListaEstruturaCodigo(0) = 5
                Case 24
                    ListaEstruturaCodigo(0) = 6
                Case 25
                    ListaEstruturaCodigo(0) = 8
            End Select

            ' The MISI course code is read from the CursosCEF_CodigoMISI record matched by the
            ' course's primary key.
            ListaEstruturaCodigo(1) = New DALMISI.CursosCEF_CodigoMISI(DALMISI.CursosCEF_CodigoMISI.Columns.Fk_Curso, CInt(tbCursos.Rows(0)("Pk_Curso"))).CodigoCursoMISI

            Return ListaEstruturaCodigo

        End Function

        ''' <summary>
        ''' Returns a level code, a fixed course code and a 0 third entry. The defaults are {1,
        ''' 862302, 0}, and only the first entry changes, driven by the CursosVoc_CodigoMISI record
        ''' for the class.
        ''' </summary>
        Public Function Da_Tipo_Curso_Vocacional(ByVal idTurma As Integer) As List(Of Integer)

            Dim ListaEstruturaCodigo() As Integer = New Integer() {1, 862302, 0}
            Dim ObjTurma As New DALENSINOBASICO.Turma(idTurma)

            Dim ObjCursosVoc_CodigoMisi As New DALMISI.CursosVoc_CodigoMISI(DALMISI.CursosVoc_CodigoMISI.Columns.Fk_Turma, idTurma)

            ' Uses the same level mapping as the CEF method; a level outside the listed cases
            ' keeps the default 1.
            Select Case ObjCursosVoc_CodigoMisi.Fk_NivelEnsino
                Case 14, 15   '1º ciclo
                    ListaEstruturaCodigo(0) = 1
                Case 16
                    ListaEstruturaCodigo(0) = 2
                Case 17
                    ListaEstruturaCodigo(0) = 3
                Case 23
                    ListaEstruturaCodigo(0) = 5
                Case 24
                    ListaEstruturaCodigo(0) = 6
                Case 25
                    ListaEstruturaCodigo(0) = 8
            End Select

            Return ListaEstruturaCodigo.ToList
        End Function

        Public Function Da_Tipo_Curso_EFA(ByVal IDTurma As Integer) As List(Of Integer)

            Return New List(Of Integer)
        End Function

        ''' <summary>
        ''' Returns the grouping id in place of the school code only under four conditions: the MISI
        ''' school record exists, Agrup_Id has a value, that value is nonzero, and the trimmed Sede
        ''' is "S". Otherwise the given code comes back unchanged. Example: a seat school with
        ''' Agrup_Id 500 returns 500, while the same record with Sede "N" returns the input code.
        ''' </summary>
        Public Function VerificaCodigoEscolaCodigoAgrupamento(ByVal CodigoEscola As Integer) As Integer
            Dim ObjEscolaMisi As New DALMISI.Escolas_Misi(DALMISI.Escolas_Misi.Columns.Cod_Escola, CodigoEscola)

            If ObjEscolaMisi.IsNew Then
                Return CodigoEscola
            Else
                If ObjEscolaMisi.Agrup_IdHasValue Then
                    If ObjEscolaMisi.Agrup_Id <> 0 And Trim(ObjEscolaMisi.Sede) = "S" Then
                        Return ObjEscolaMisi.Agrup_Id
                    Else
                        Return CodigoEscola
                    End If
                Else
                    Return CodigoEscola
                End If
            End If

        End Function

        ''' <summary>
        ''' Select Case True takes the first flag that is set, checked in the order EFA, then
        ''' Profissional, then Recorrente. When none is set, the regular path is used.
        ''' </summary>
        Public Function ConstroiCodigoTurmaParaMISI(AnoLetivo As Integer, ByVal IDTurma As Integer, ByVal Profissional As Boolean, ByVal EFA As Boolean, ByVal Recorrente As Boolean) As String

            Dim Codigo As String = ""

            Select Case True
                Case EFA
                    ' The builder fills the shared UtilXml dictionary, so it must run before the
                    ' lookup. The EFA builder receives no school year.
                    ConstroiListaCodigosTurmasParaMISI_EFA(1)
                    If UtilXml._ListaCodigosTurmaMisiEFA.ContainsKey(IDTurma) Then
                        Codigo = UtilXml._ListaCodigosTurmaMisiEFA(IDTurma)
                    End If

                Case Profissional

                    ConstroiListaCodigosTurmasParaMISI_Profissional(AnoLetivo, 1)
                    If UtilXml._ListaCodigosTurmaMisiProfissional.ContainsKey(IDTurma) Then
                        Codigo = UtilXml._ListaCodigosTurmaMisiProfissional(IDTurma)
                    End If

                Case Recorrente
                    ConstroiListaCodigosTurmasParaMISI_Recorrente(AnoLetivo, 1)
                    If UtilXml._ListaCodigosTurmaMisiRecorrente.ContainsKey(IDTurma) Then
                        Codigo = UtilXml._ListaCodigosTurmaMisiRecorrente(IDTurma)
                    End If

                Case Else
                    ConstroiListaCodigosTurmasParaMISI_Regular(AnoLetivo)
                    If UtilXml._ListaCodigosTurmaMisiRegular.ContainsKey(IDTurma) Then
                        Codigo = UtilXml._ListaCodigosTurmaMisiRegular(IDTurma)
                    End If
            End Select

            ' An empty string is returned when the class id is not in the chosen dictionary.
            Return Codigo

        End Function

    End Class

End Namespace
