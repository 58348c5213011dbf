' Builds lists of Classe objects (class groups) for the school year in Year, one function each for
' vocational (Pro), EFA and recurrent (Rec) teaching, each returning an empty list when that kind
' of teaching is absent. The Pro and Rec functions run one flat joined query and then regroup its
' rows in memory by Pk_Turma, taking group-level fields from the first row of each group. Only the
' Pro path goes further, nesting subjects per group and teachers per subject, and resolving
' school, subject and teacher codes through _mapper. EFA groups come from a parameterised SQL
' query over the school-year date window. Small row and key classes close the file.
Imports System.Data.SqlClient
Imports DW
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.[Shared]
Imports DW.Entities
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports InovarDal.DataStructRegular
Imports InovarDal.DataAcessFactorys
Imports DAL = BriteRix.DAL


Namespace DataWareHouseV2
Partial Public Class DataWareHouseLoaderV2


#Region "Pro"
    ''' <summary>
    ''' Returns one Classe per vocational group of Year, each carrying its subjects and, for each
    ''' subject, the teachers found through its shift assignments.
    ''' </summary>
    Public Function DaDisciplinasTurmasProfissional() As List(Of Classe)
        Dim turmas = New List(Of Classe)()

        ' With no vocational teaching the query is skipped entirely.
        If Not haveProfissional Then
            Return turmas
        End If

#Region "Query Dets Turma Pro"

        ' Translates requested LevelEnum IDs into the year keys stored on Turma.Fk_Ano; for
        ' example, niveis holding only Y11Pro yields {15}.
        Dim niveisPro = New List(Of Integer)

        If niveis.Contains(LevelEnum.Y10Pro.ID) Then niveisPro.Add(14)
        If niveis.Contains(LevelEnum.Y11Pro.ID) Then niveisPro.Add(15)
        If niveis.Contains(LevelEnum.Y12Pro.ID) Then niveisPro.Add(16)

        ' Because of DISTINCT, the result holds one row per distinct combination of these columns,
        ' so a group repeats once per subject and again per teacher of that subject.
        Dim sqlCols As String() = {
                String.Concat("distinct ", DAL.Disciplina.Columns.Pk_Disciplina), DAL.Disciplina.Columns.NomeExtenso,
                DAL.Disciplina.Columns.Sigla, DAL.Turma.Columns.Fk_Ano, DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                DAL.MatrizCurricular.OrdemColumn.QualifiedName, DAL.Turma.Columns.Designacao, DAL.ProfessorTurno.Columns.Fk_Professor, DAL.MatrizCurricular.Columns.Fk_Curso, DAL.Turma.Columns.Fk_EscolaAgrupamento, DAL.Curso.NomeColumn.QualifiedName, DAL.Turma.Columns.Pk_Turma, DAL.Turma.Columns.ExportarTurmaParaMISI
        }

        ' Inner joins drop groups lacking an offering, distribution, matrix, subject, shift or
        ' course; the left join on ProfessorTurno keeps subjects with no assigned teacher, whose
        ' Fk_Professor comes back null.
        Dim qDadosProfessorTurno As DataTable = DAL.DB.[Select](sqlCols).From(DAL.Turma.Schema) _
                .InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
                .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(DAL.Curso.Pk_CursoColumn, DAL.MatrizCurricular.Fk_CursoColumn) _
                .LeftOuterJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                .Where(DAL.Turma.Columns.Fk_Ano).[In](niveisPro) _
                .And(DAL.Turma.Columns.AnoLectivo).IsEqualTo(Year) _
                .ExecuteDataSet().Tables(0)

#End Region


        ' Each distinct group id drives one pass of the loop below.
        Dim lstIdsTurmas = Data.DataTables.Distinct(qDadosProfessorTurno, DAL.Turma.Columns.Pk_Turma)

        For Each pkTurma As Integer In lstIdsTurmas
            Dim rowT As DataRow() = qDadosProfessorTurno.[Select](String.Concat(DAL.Turma.Columns.Pk_Turma & " = ", pkTurma))
            ' The id came from this same table, so the filter always matches at least one row and
            ' index 0 exists.
            Dim row = rowT(0)

            Dim idTurma As Integer = Data.DataRows.Try(row, DAL.Turma.Columns.Pk_Turma, 0)
            ' The " - Pro" suffix keeps vocational designations apart from regular and recurrent
            ' groups with the same name.
            Dim designacao As String = Data.DataRows.Try(row, DAL.Turma.Columns.Designacao) & " - Pro"
            ' Maps the stored year key back to a level; a missing Fk_Ano becomes 0 before the
            ' lookup.
            Dim level As Integer = LevelEnum.GetLevelByOrderProfissional(Data.DataRows.Try(row, DAL.Turma.Columns.Fk_Ano, 0)).ID
            Dim escola As String = _mapper.GetEscola(Data.DataRows.Try(row, DAL.Turma.Columns.Fk_EscolaAgrupamento, 0))
            Dim idCurso As Integer = Data.DataRows.Try(row, DAL.MatrizCurricular.Columns.Fk_Curso, 0)
            Dim nomeCurso As String = Data.DataRows.Try(Of String)(row, DAL.Curso.Columns.Nome, "")
            Dim exportarMISI As Boolean = Data.DataRows.Try(Of Boolean)(row, DAL.Turma.Columns.ExportarTurmaParaMISI, False)

            ' Stays Nothing unless the school uses semesters, the group's configuration holds a
            ' valid organisation, and that organisation is one of the two types checked below.
            Dim tipoOrganizacaoTurma As TipoOrganizacao = Nothing
            If escolaUsaSemestres Then
                Dim cfgAvalTurmaSemestres As ConfigTurmaAvaliacaoSemestres = _dadosExtraLoaderPro.GetConfigTurma(idTurma).AvaliacaoSemestres
                If cfgAvalTurmaSemestres.IsOrganizacaoValida() Then
                    Dim objOrgSemestres As InovarDal.IdentOrmModel.Organizacao
                    objOrgSemestres = OrganizacaoFactory.GetById(cfgAvalTurmaSemestres.IdOrganizacao)
                    ' Any other organisation type leaves tipoOrganizacaoTurma as Nothing.
                    If objOrgSemestres.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.TwoSemestres Then
                        tipoOrganizacaoTurma = TipoOrganizacao.TwoSemestres
                    End If
                    If objOrgSemestres.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.QuatroTrimestre Then
                        tipoOrganizacaoTurma = TipoOrganizacao.QuatroTrimestre
                    End If
                End If
            End If

            Dim novaClasse = New Classe(idTurma.ToString(), designacao, level, escola, idCurso, nomeCurso, TipoEnsino.Pro, exportarMISI, tipoOrganizacaoTurma)
            ' Narrows the flat result to this group's rows so subjects can be grouped within it.
            Dim disciplinasRows As DataTable = GLOBAL_.UtilService.SelectToDT(qDadosProfessorTurno, DAL.Turma.Columns.Pk_Turma & " = " & CStr(pkTurma))
            Dim lstIdsDisciplinas = Data.DataTables.Distinct(disciplinasRows, DAL.Disciplina.Columns.Pk_Disciplina)
            For Each IdDisc As Integer In lstIdsDisciplinas
                Dim drT As DataTable = GLOBAL_.UtilService.SelectToDT(disciplinasRows, DAL.Disciplina.Columns.Pk_Disciplina & " = " & CStr(IdDisc))
                ' The first row of the subject supplies its name, code, order and option group;
                ' the other rows for it are read only for teachers.
                Dim rowD = drT.AsEnumerable().ElementAtOrDefault(0)

                Dim novaDisciplina = New DisciplinaTurma()
                novaDisciplina.Nome = Data.DataRows.Try(rowD, DAL.Disciplina.Columns.NomeExtenso)
                novaDisciplina.Sigla = Data.DataRows.Try(rowD, DAL.Disciplina.Columns.Sigla)
                novaDisciplina.Ordem = Data.DataRows.Try(rowD, DAL.MatrizCurricular.Columns.Ordem, 0)
                novaDisciplina.OpcaoDisciplinar = Data.DataRows.Try(Of String)(rowD, DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, "")
                ' Vocational subjects are always marked without an exam.
                novaDisciplina.HasExam = False
                novaDisciplina.CodigoMisi = _mapper.GetDisciplina(Data.DataRows.Try(rowD, DAL.Disciplina.Columns.Pk_Disciplina, 0))

                ' Every row of the subject is scanned, so a teacher is added once for each row in
                ' which they appear.
                For Each rowP As DataRow In drT.Rows
                    Dim idProfessor As Integer = Data.DataRows.Try(rowP, DAL.ProfessorTurno.Columns.Fk_Professor, 0)
                    ' A null from the left join reads as 0, meaning the subject has no teacher on
                    ' that row.
                    If idProfessor = 0 Then Continue For

                    Dim dadosProfessor As DadosProfessor = _mapper.GetDadosProfessor(idProfessor)

                    ' Teachers whose mapped name is empty are left out of the list.
                    If dadosProfessor.Nome = "" Then Continue For

                    novaDisciplina.Teachers.Add(New Professor(idProfessor, dadosProfessor.Nome, dadosProfessor.NumeroContribuinte))
                Next

                novaClasse.Disciplinas.Add(novaDisciplina)
            Next

            turmas.Add(novaClasse)
        Next

        Return turmas
    End Function

#End Region

#Region "EFA"


    ''' <summary>
    ''' Returns one Classe per EFA group whose dates overlap the school year; these groups carry no
    ''' subjects or teachers.
    ''' </summary>
    Public Function DaTurmasEFA() As List(Of Classe)
        Dim turmas As List(Of Classe) = New List(Of Classe)()

        If Not HaveEFA() Then
            Return turmas
        End If

        ' Loads the school-year record for Year, whose P1DataInicio and P3DataFim bound the date
        ' window used below.
        Dim AnoLectivoObj As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)

        Dim bd As String = SQL.GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa)

        ' A group matches if it starts inside the window, ends inside it, or starts before and
        ' ends after it; the qualified course designation column is injected through String.Format
        ' and aliased Curso.
        Dim query As String = String.Format("select t.NomeReferencial, t.IdEscola, t.Designacao, Pk_Curso, t.Id, t.IdTipologia,
{0} Curso
from EFA_Turma t
join C_Curso on t.IdTipologia = pk_curso 
where t.Inicio between @P1DataInicio and @P3DataFim
or t.Fim between @P1DataInicio and @P3DataFim
or (t.Inicio < @P1DataInicio and t.Fim > @P3DataFim)", DALEducacaoFormacaoAdultos.Curso.DesignacaoColumn.QualifiedName)
        ' Only the date part of each bound is passed, so the comparison ignores time of day.
        Dim classesRows As DataTable = SQL.Q(BdItem.Efa, query, SQL.Parameter("P1DataInicio", AnoLectivoObj.P1DataInicio.Date), SQL.Parameter("P3DataFim", AnoLectivoObj.P3DataFim.Date))
        ' The Using block disposes the table once all rows have been turned into Classe objects.
        Using classesRows
            For Each row As DataRow In classesRows.Rows

                Dim designacao As String = Data.DataRows.Try(row, "Designacao")
                Dim NomeReferencial As String = Data.DataRows.Try(row, "NomeReferencial")

                ' A reference name is prefixed when present; for example, NomeReferencial "R" and
                ' Designacao "T1" give "R - T1".
                If Not String.IsNullOrEmpty(NomeReferencial) Then
                    designacao = NomeReferencial & " - " & designacao
                End If

                ' Level is fixed to EFA, the course id comes from IdTipologia, MISI export is
                ' always False and no organisation type is set.
                Dim novaClasse As New Classe(Data.DataRows.Try(row, "Id", 0).ToString(), designacao,
                                         LevelEnum.EFA.ID,
                                         _mapper.GetEscola(Data.DataRows.Try(row, "IdEscola", 0)),
                                         Data.DataRows.Try(row, "IdTipologia", 0), Data.DataRows.Try(row, "Curso"), TipoEnsino.Efa, False, Nothing)


                turmas.Add(novaClasse)
            Next
        End Using
        Return turmas
    End Function

#End Region

#Region "Rec"

    ''' <summary>
    ''' Returns one Classe per recurrent group of Year, built from the first row of each group.
    ''' </summary>
    Public Function DaDisciplinasTurmasRec() As List(Of Classe)
        Dim turmas As New List(Of Classe)

        If Not HaveRecorrente() Then
            Return turmas
        End If

#Region "Query Dets Turma Rec"

        ' The recurrent records key their years by order (14, 15, 16), so the requested recurrent
        ' levels are translated to those keys, as for the vocational query.
        Dim niveisRec = LevelEnum.AnosRecorrente.Where(Function(x) niveis.Contains(x.ID)).Select(Function(x) x.Order).ToList()

        ' Unlike the vocational query, this one has no teacher join, so recurrent groups carry no
        ' subjects or teachers.
        Dim sqlCols2 As String() = {
     "distinct " & InovarRecorrenteDAL.DAL.Disciplina.Columns.Pk_Disciplina, InovarRecorrenteDAL.DAL.Disciplina.Columns.NomeExtenso, InovarRecorrenteDAL.DAL.Disciplina.Columns.Sigla, InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, InovarRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
     InovarRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn.QualifiedName, InovarRecorrenteDAL.DAL.Turma.Columns.Designacao, InovarRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_Curso, InovarRecorrenteDAL.DAL.Curso.NomeColumn.QualifiedName, InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma, InovarRecorrenteDAL.DAL.Turma.Columns.ExportarMISI
        }

        Dim QDadosTurmaRec As DataTable = InovarRecorrenteDAL.DAL.DB.[Select](sqlCols2).From(InovarRecorrenteDAL.DAL.Turma.Schema) _
            .InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.Curso.Pk_CursoColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_CursoColumn) _
            .Where(InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano).[In](niveisRec) _
            .And(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(Year) _
            .ExecuteDataSet().Tables(0)

#End Region

        ' Same regrouping as the vocational path: one Classe per distinct group id.
        Dim lstIdsTurmas = Data.DataTables.Distinct(QDadosTurmaRec, InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma)


        For Each IdTurma As Integer In lstIdsTurmas

            Dim rowT As DataRow() = QDadosTurmaRec.Select(InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma & " = " & CStr(IdTurma))
            Dim row = rowT(0)

            ' Every recurrent group is assigned the school mapped from id 1, and Fk_Ano is read
            ' with CInt instead of Try, so it must be non-null on every row.
            Dim turma = New Classe(Data.DataRows.Try(row, InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma, 0).ToString(),
                                   Data.DataRows.Try(row, InovarRecorrenteDAL.DAL.Turma.Columns.Designacao) & " - Rec",
                                   LevelEnum.GetLevelByOrderRecorrente(CInt(row(InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano))).ID,
                                   _mapper.GetEscola(1),
                                   Data.DataRows.Try(row, InovarRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_Curso, 0),
                                   Data.DataRows.Try(row, InovarRecorrenteDAL.DAL.Curso.Columns.Nome),
                                   TipoEnsino.Rec,
                                   Data.DataRows.Try(Of Boolean)(row, InovarRecorrenteDAL.DAL.Turma.Columns.ExportarMISI, False), Nothing)

            turmas.Add(turma)
        Next

        Return turmas
    End Function

    ''' <summary>
    ''' Returns 0 for Nothing or an empty string; any other text is converted by
    ''' UtilService.CInteger.
    ''' </summary>
    Private Function StringToIntSafe(ByVal value As String) As Integer
        If String.IsNullOrEmpty(value) Then Return 0
        Return UtilService.CInteger(value)
    End Function

#End Region

    ''' <summary>
    ''' Typed shape mirroring the vocational query's columns; the option group is nullable because a
    ''' subject need not belong to one.
    ''' </summary>
    Friend Class DisciplinaTurmaRow
        Public Property Pk_Turma As Integer
        Public Property Pk_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property Sigla As String
        Public Property Fk_Ano As Integer
        Public Property Fk_GrupoOpcaoDisciplinar As Integer?
        Public Property Ordem As Integer
        Public Property Designacao As String
        Public Property Fk_Professor As Integer
        Public Property Fk_Curso As Integer
        Public Property Fk_Escola As Integer
        Public Property Nome As String
    End Class

    ''' <summary>
    ''' Describes one evaluation period of a group together with the date range it covers.
    ''' </summary>
    Friend Class TurmaMomentoSlot
        Public Property IdTurma As Integer
        Public Property PeriodoKey As Integer
        Public Property PeriodoEnum As PeriodsEnum
        Public Property DataInicio As Date
        Public Property DataFim As Date

        Public ReadOnly Property WindowKey As String
            Get
                ' Two slots with the same start and end dates share this key whatever their group
                ' or period.
                Return Me.DataInicio.ToString("yyyyMMdd") & "_" & Me.DataFim.ToString("yyyyMMdd")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds planned lessons, given lessons and the absence limit for one subject of one group in
    ''' one period.
    ''' </summary>
    Friend Class PrevistasDadasHelper
        Public Property Fk_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property Pk_Turma As Integer
        Public Property Periodo As Integer
        Public Property AulasPrevistas As Double
        Public Property AulasDadas As Double
        Public Property MaximoFaltas As Double

        ''' <summary>
        ''' Builds the composite lookup key; for example, group 12, subject 7 and period 2 give
        ''' "12_7_2".
        ''' </summary>
        Public Shared Function GetKey(ByVal idTurma As Integer, ByVal idDiscip As Integer, ByVal periodo As Integer) As String
            Return String.Format("{0}_{1}_{2}", idTurma, idDiscip, periodo)
        End Function
    End Class
End Class
End Namespace
