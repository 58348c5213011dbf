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
Imports TalroZo.DataWareHouseV2

' The adult-education and recurrent classes, as DataWareHouseLoaderV2 (the second whole version of this loader, DataWareHouseLoaderV2.Disciplinas.vb) has them.
Partial Public Class DataWareHouseLoader

#Region "EFA"


    ''' <summary>
    ''' Returns adult-education groups whose dates overlap the school year. Returns an empty list
    ''' when that component is absent.
    ''' </summary>
    Public Function DaTurmasEFA() As List(Of Classe)
        Dim turmas As List(Of Classe) = New List(Of Classe)()

        If Not HaveEFA() Then
            Return turmas
        End If

        Dim AnoLectivoObj As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)

        Dim bd As String = SQL.GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa)

        ' Selects groups whose period overlaps the school-year window. That covers groups that
        ' start inside it, end inside it, or span it entirely. BETWEEN is inclusive, so a group
        ' ending exactly on the window start is included. No school or year column is filtered;
        ' dates alone decide.
        Dim query As String = String.Format("select t.NomeReferencial, t.IdEscola, t.Designacao, Pk_Curso, t.Id, t.IdTipologia,
{0} Curso
from EFA_Turma t
join C_Curso on t.IdTipologia = pk_curso 
where t.Inicio between @P1DataInicio and @P3DataFim
or t.Fim between @P1DataInicio and @P3DataFim
or (t.Inicio < @P1DataInicio and t.Fim > @P3DataFim)", DALEducacaoFormacaoAdultos.Curso.DesignacaoColumn.QualifiedName)
        Dim classesRows As DataTable = SQL.Q(BdItem.Efa, query, SQL.Parameter("P1DataInicio", AnoLectivoObj.P1DataInicio.Date), SQL.Parameter("P3DataFim", AnoLectivoObj.P3DataFim.Date))
        Using classesRows
            For Each row As DataRow In classesRows.Rows

                Dim designacao As String = Data.DataRows.Try(row, "Designacao")
                Dim NomeReferencial As String = Data.DataRows.Try(row, "NomeReferencial")

                ' Example: NomeReferencial "R" and Designacao "T1" give "R - T1". Without a
                ' referencial, only the designation is used.
                If Not String.IsNullOrEmpty(NomeReferencial) Then
                    designacao = NomeReferencial & " - " & designacao
                End If

                ' Adult-education groups all get the EFA level and no subjects. MISI export is
                ' always False and no term organisation is set.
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
    ''' Returns recurrent-education groups for the year at the requested levels. Returns an empty
    ''' list when that component is absent.
    ''' </summary>
    Public Function DaDisciplinasTurmasRec() As List(Of Classe)
        Dim turmas As New List(Of Classe)

        If Not HaveRecorrente() Then
            Return turmas
        End If

#Region "Query Dets Turma Rec"

        ' Unlike the vocational query, this one has no teacher join, so recurrent groups carry no
        ' subjects or teachers. It also filters Fk_Ano by niveis directly.
        Dim sqlCols2 As String() = {
     "distinct " & InovarRecorrenteDAL.DAL.Disciplina.Columns.Pk_Disciplina, InovarRecorrenteDAL.DAL.Disciplina.Columns.NomeExtenso, InovarRecorrenteDAL.DAL.Disciplina.Columns.Sigla, InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, InovarRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
     InovarRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn.QualifiedName, InovarRecorrenteDAL.DAL.Turma.Columns.Designacao, InovarRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_Curso, InovarRecorrenteDAL.DAL.Curso.NomeColumn.QualifiedName, InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma, InovarRecorrenteDAL.DAL.Turma.Columns.ExportarMISI
        }

        Dim QDadosTurmaRec As DataTable = InovarRecorrenteDAL.DAL.DB.[Select](sqlCols2).From(InovarRecorrenteDAL.DAL.Turma.Schema) _
            .InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(InovarRecorrenteDAL.DAL.Curso.Pk_CursoColumn, InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_CursoColumn) _
            .Where(InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano).[In](niveis) _
            .And(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(Year) _
            .ExecuteDataSet().Tables(0)

#End Region

        Dim lstIdsTurmas = Data.DataTables.Distinct(QDadosTurmaRec, InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma)


        For Each IdTurma As Integer In lstIdsTurmas

            Dim rowT As DataRow() = QDadosTurmaRec.Select(InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma & " = " & CStr(IdTurma))
            Dim row = rowT(0)

            ' CInt on Fk_Ano throws if the value is DBNull, whereas the other fields fall back to
            ' defaults. Every recurrent group is assigned the school mapped from key 1.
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
    ''' Null or empty input returns 0 without calling CInteger.
    ''' </summary>
    Private Function StringToIntSafe(ByVal value As String) As Integer
        If String.IsNullOrEmpty(value) Then Return 0
        Return UtilService.CInteger(value)
    End Function

#End Region

End Class
