' Read-only queries and one batch save over school years, class periods, classes and teacher
' assignments, each built fresh through the query builders and record objects of the data layers.
' No state is shared between methods and no call order is required. Classes are matched to a
' school either directly or through its school groupings, always filtered by the school year
' number.
Imports InovarDal
Imports System.Web
Imports MilaLia.Core

Namespace EnsinoBasico
Public Class AnoLectivoServiceNovoLayout

    Function VerificaSeEscolaTemAnosLectivos(ByVal pkEscola As Integer) As Boolean
        ' Loads the year record by its school key; IsNew stays true when no row matched, so the
        ' negation means at least one school year exists.
        Return Not (New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Fk_Escola, pkEscola).IsNew)
    End Function

    ''' <summary>
    ''' True when no class of the given grouping and year uses any year name belonging to the
    ''' teaching level, so the level can be removed.
    ''' </summary>
    Function VerificaSeSePodeEliminarNivelEnsinoDaEscolaAgrupamento(idEscolaAgrupamento As Integer, anoLectivo As Integer, idNivelEnsino As Integer) As Boolean

        'Apanha os anos  
        Dim dtResultadoAnos = DALIDENT.DB.Select(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino).ExecuteDataSet().Tables(0)
        ' The distinct year-name keys feed the In filter on the class year below.
        Dim listaAnos As List(Of Integer) = Extensions.Data.DataTables.Distinct(dtResultadoAnos, DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar)

        Dim dtResultado = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma).From(DALENSINOBASICO.Turma.Schema). _
                     Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(listaAnos). _
                     And(DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(idEscolaAgrupamento). _
                     And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)

        Return dtResultado.Rows.Count = 0
    End Function

    ''' <summary>
    ''' Grava List<DTOTemposLectivos> para o AnoLectivo
    ''' </summary>
    ''' <param name="lTempos">Lista de DTOTemposLectivos a gravar</param>
    Sub GravaTemposLectivosDefault(lTempos As List(Of BriteRix.DALDTOs.DTOTemposLectivos))
        ' Each DTO key loads an existing period record, only the start and end times are
        ' overwritten, and all records are written in one batch.
        Dim lATT As New DALIDENT.AnoLectivoTempoLectivoCollection
        For Each Tem In lTempos
            Dim DAL As New DALIDENT.AnoLectivoTempoLectivo(Tem.PK_AnoLectivoTempoLectivo)
            DAL.HoraInicio = Tem.HoraInicio
            DAL.HoraTermo = Tem.HoraTermo
            lATT.Add(DAL)
        Next
        lATT.BatchSave()
    End Sub

    Function DaAnoLectivoActivo(pkEscola As Integer) As Integer
        Dim dt As DataTable = DALIDENT.DB.Select(DALIDENT.AnoLectivo.Columns.Ano).From(DALIDENT.AnoLectivo.Schema).Where(DALIDENT.AnoLectivo.Columns.Activo).IsEqualTo(1).And(DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then
            ' Nothing converts to 0 for Integer, so callers see 0 when the school has no active
            ' year.
            Return Nothing
        Else
            Return CInt(dt.Rows(0)(0))
        End If
    End Function

    Public Function DaListaTurmasEProfsAnoLectivo(pkEscola As Integer, anoLectivo As Integer) As Dictionary(Of Integer, List(Of Integer))

        Dim dic As New Dictionary(Of Integer, List(Of Integer))
        ' The school's groupings are resolved first, because classes reference groupings rather
        ' than the school itself.
        Dim colEscolaAgrup As DALIDENT.EscolasAgrupamentoCollection = New DALIDENT.EscolasAgrupamentoCollection().Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola, pkEscola).Load
        Dim lIdsEscolas = From x In colEscolaAgrup Select x.Pk_EscolaAgrupamento

        ' The aliases let the loop below address the columns as "Pk_Turma" and "Fk_Professor".
        ' DISTINCT keeps one row per teacher and class pair. Only active assignments are kept.
        Dim dt = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " Fk_Professor", DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma"). _
                    From(DALENSINOBASICO.OfertaProfessor.Schema). _
                        InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn). _
                        InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn). _
                        InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn). _
                    Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo). _
                        And(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(lIdsEscolas). _
                        And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

        For Each idTurma In Extensions.Data.DataTables.Distinct(Of Integer)(dt, "Pk_Turma")
            ' For example, rows (P5,T10), (P7,T10) and (P5,T11) give {10: [5,7], 11: [5]}.
            dic(idTurma) = (From r As DataRow In dt.Select("Pk_Turma = " & idTurma) Select CInt(r("Fk_Professor"))).ToList
        Next

        Return dic
    End Function


End Class
End Namespace
