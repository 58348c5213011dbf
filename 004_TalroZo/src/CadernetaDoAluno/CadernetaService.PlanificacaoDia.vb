' Reads chains of Dominio, Conteudo, Descritore, AnosDescritore and PlanificacaoMensal rows from
' the database with SubSonic query builders, and turns each result row into a
' DtoDescritoreDiaTempo. The two per-tempo queries also join PlanificacaoSemanal. All four
' Get…Planificacao methods use the same inner-join chain and the same row-to-DTO mapping. They
' differ only in their filters: the per-tempo pair match one day, tempo and turma, while the
' per-dia pair match a month. The idTempo and idTurma stored in each DTO are the caller's
' arguments, not values read from the row. Smaller helpers look up a Dominio's disciplina, list
' school years for a nivel, and build or compare lists of disciplina ids taken from
' DTOHorarioDatasDetalhesCaderneta items.
Imports System.Data.SqlClient
Imports MilaLia.Auxilio
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Interfaces.Json
Imports MilaLia.Core.Interfaces
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_

Namespace CadernetaDoAluno
Partial Public Class CadernetaService
    ''' <summary>
    ''' Returns the weekly-planned descriptors for one day, tempo and turma, limited to the given
    ''' disciplinas, nivel and school year. Only AnosDescritore rows with Estado = 1 under a
    ''' PlanificacaoMensal with MesActivo = 1 are kept. Unlike
    ''' GetListPlanificacaoJaAplicadosPorTempo, this query does not filter on the month of diaDoAno.
    ''' </summary>
    Public Function GetListPlanificacaoPorTempoCreche(idNivel As Integer, diaDoAno As String, idDisciplinas As List(Of Integer), periodo As Integer, idTempo As Integer, idAno As Integer, idTurma As Integer) As List(Of DALDTOs.DtoDescritoreDiaTempo)
        Dim lista As New List(Of DALDTOs.DtoDescritoreDiaTempo)

        Dim mes As Integer = DatePart(DateInterval.Month, UtilService.CDateMinha(diaDoAno))

        ' DISTINCT compares every selected column, including Pk_PlanificacaoSemanal. So a
        ' descritor linked to two weekly rows still comes back twice. Because every join is an
        ' inner join, a Dominio with no matching Conteudo, Descritore, AnosDescritore, monthly and
        ' weekly row yields nothing.
        Dim dt As DataTable = DB.Select(" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
            PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal,
            Conteudo.Columns.Pk_Conteudo,
            Descritore.Columns.Pk_Descritor,
            Dominio.Columns.Fk_NivelDeEnsino,
            Dominio.Columns.Fk_Disciplina,
            Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
            Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
            Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor,
            DALENSINOBASICO.PlanificacaoMensal.Columns.Mes,
            DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal,
            DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo,
            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor
            ).From(Dominio.Schema) _
        .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
        .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
        .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
        .InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn) _
        .InnerJoin(DALENSINOBASICO.PlanificacaoSemanal.Fk_PlanificacaoMensalColumn, DALENSINOBASICO.PlanificacaoMensal.Pk_PlanificacaoMesalColumn) _
            .Where(Dominio.Columns.Fk_Disciplina).In(idDisciplinas) _
            .And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
            .And(AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1) _
            .And(PlanificacaoSemanal.Columns.DiaDoAno).IsEqualTo(diaDoAno) _
            .And(PlanificacaoSemanal.Columns.Fk_TempoLectivo).IsEqualTo(idTempo) _
            .And(PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno).ExecuteDataSet().Tables(0)
        ' One DTO per result row, in the order the database returns them. The ids go to the
        ' constructor with 0 as the second argument of row.Try, and the names come from the column
        ' aliases set in the select list.
        For Each row As DataRow In dt.Rows
            Dim descritor = New DALDTOs.DtoDescritoreDiaTempo(row.Try(Descritore.Columns.Pk_Descritor, 0), row.Try(Dominio.Columns.Pk_Dominio, 0), row.Try(Conteudo.Columns.Pk_Conteudo, 0), row.Try("nomeDescritor"), row.Try("nomeDominio"), row.Try("nomeConteudo"), idTempo, row.Try(DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), idTurma)
            ' Only the two per-tempo queries select Pk_PlanificacaoSemanal, so only they fill
            ' IdPlanificacaoSemanal.
            descritor.IdPlanificacaoSemanal = row.Try(DALENSINOBASICO.PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal, 0)
            lista.Add(descritor)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Same joins and DISTINCT as GetListPlanificacaoPorTempoCreche, with two differences: there is
    ''' no disciplina filter, and PlanificacaoMensal.Mes must equal the month taken from diaDoAno.
    ''' </summary>
    Public Function GetListPlanificacaoJaAplicadosPorTempo(idNivel As Integer, diaDoAno As String, idDisciplinas As List(Of Integer), periodo As Integer, idTempo As Integer, idAno As Integer, idTurma As Integer) As List(Of DALDTOs.DtoDescritoreDiaTempo)
        Dim lista As New List(Of DALDTOs.DtoDescritoreDiaTempo)

        ' The month is taken from the parsed day and used in the last filter. For example, if
        ' diaDoAno parses to a date in March, mes is 3 and only monthly plans with Mes = 3
        ' qualify.
        Dim mes As Integer = DatePart(DateInterval.Month, UtilService.CDateMinha(diaDoAno))

        ' idDisciplinas is not applied here, so descriptors of every disciplina of the nivel that
        ' match the day, tempo, turma, year and month are returned.
        Dim dt As DataTable = DB.Select(" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
            PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal,
            Conteudo.Columns.Pk_Conteudo,
            Descritore.Columns.Pk_Descritor,
            Dominio.Columns.Fk_NivelDeEnsino,
            Dominio.Columns.Fk_Disciplina,
            Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
            Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
            Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor,
            DALENSINOBASICO.PlanificacaoMensal.Columns.Mes,
            DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal,
            DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo,
            DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor
            ).From(Dominio.Schema) _
        .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
        .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
        .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
        .InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn) _
        .InnerJoin(DALENSINOBASICO.PlanificacaoSemanal.Fk_PlanificacaoMensalColumn, DALENSINOBASICO.PlanificacaoMensal.Pk_PlanificacaoMesalColumn) _
            .Where(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
            .And(AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1) _
            .And(PlanificacaoSemanal.Columns.DiaDoAno).IsEqualTo(diaDoAno) _
            .And(PlanificacaoSemanal.Columns.Fk_TempoLectivo).IsEqualTo(idTempo) _
            .And(PlanificacaoSemanal.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno) _
            .And(PlanificacaoMensal.Columns.Mes).IsEqualTo(mes).ExecuteDataSet().Tables(0)
        For Each row As DataRow In dt.Rows
            Dim descritor = New DALDTOs.DtoDescritoreDiaTempo(row.Try(Descritore.Columns.Pk_Descritor, 0), row.Try(Dominio.Columns.Pk_Dominio, 0), row.Try(Conteudo.Columns.Pk_Conteudo, 0), row.Try("nomeDescritor"), row.Try("nomeDominio"), row.Try("nomeConteudo"), idTempo, row.Try(DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), idTurma)
            descritor.IdPlanificacaoSemanal = row.Try(DALENSINOBASICO.PlanificacaoSemanal.Columns.Pk_PlanificacaoSemanal, 0)
            lista.Add(descritor)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Returns monthly-planned descriptors for the given disciplinas, school year, nivel and month,
    ''' restricted to Dominio rows whose AnoLectivo equals anoLetivo. No weekly plan or day is
    ''' involved. The caller supplies the month instead of a date.
    ''' </summary>
    Public Function GetListPlanificacaoPorDia(idNivel As Integer, idDisciplinas As List(Of Integer), periodo As Integer, idTempo As Integer, idAno As Integer, mes As Integer, idTurma As Integer, anoLetivo As Integer) As List(Of DALDTOs.DtoDescritoreDiaTempo)
        Dim lista As New List(Of DALDTOs.DtoDescritoreDiaTempo)

        ' Without the PlanificacaoSemanal join and without DISTINCT, each
        ' AnosDescritore/PlanificacaoMensal pair reaching a Descritore yields its own row. The
        ' same descritor can therefore appear once per matching monthly plan.
        Dim dt As DataTable = DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
            DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
            DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
            DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino,
            DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
            DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
            DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
            DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
            DALENSINOBASICO.PlanificacaoMensal.Columns.Mes,
            DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal,
            DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo
            ).From(Dominio.Schema) _
        .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
        .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
        .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
        .InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn) _
            .Where(Dominio.Columns.Fk_Disciplina).In(idDisciplinas) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).And(AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1) _
            .And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).In(mes) _
            .And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables(0)

        ' IdPlanificacaoSemanal is left unset here because no weekly column is selected. Every DTO
        ' gets the same idTempo and idTurma passed in.
        For Each row As DataRow In dt.Rows
            Dim descritor = New DALDTOs.DtoDescritoreDiaTempo(row.Try(Descritore.Columns.Pk_Descritor, 0), row.Try(Dominio.Columns.Pk_Dominio, 0), row.Try(Conteudo.Columns.Pk_Conteudo, 0), row.Try("nomeDescritor"), row.Try("nomeDominio"), row.Try("nomeConteudo"), idTempo, row.Try(DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), idTurma)
            lista.Add(descritor)
        Next

        Return lista
    End Function
    ''' <summary>
    ''' Like GetListPlanificacaoPorDia, but with no disciplina filter and no AnoLectivo filter. Rows
    ''' are matched only by school year, nivel, Estado = 1, MesActivo = 1 and month, so descriptors
    ''' from every disciplina and lectivo year of the nivel can be returned.
    ''' </summary>
    Public Function GetListPlanificacaoPorDiaCreche(idNivel As Integer, idDisciplinas As List(Of Integer), periodo As Integer, idTempo As Integer, idAno As Integer, mes As Integer, idTurma As Integer) As List(Of DALDTOs.DtoDescritoreDiaTempo)
        Dim lista As New List(Of DALDTOs.DtoDescritoreDiaTempo)

        ' The select list and joins are identical to GetListPlanificacaoPorDia. The mapping loop
        ' below is identical too, so a change to one query's columns or DTO constructor usually
        ' has to be repeated in the other three.
        Dim dt As DataTable = DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
            DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
            DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
            DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino,
            DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
            DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo",
            DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor",
            DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio",
            DALENSINOBASICO.PlanificacaoMensal.Columns.Mes,
            DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal,
            DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo
            ).From(Dominio.Schema) _
        .InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn) _
        .InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn) _
        .InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn) _
        .InnerJoin(PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno) _
            .And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).And(AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1) _
            .And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).In(mes).ExecuteDataSet().Tables(0)

        For Each row As DataRow In dt.Rows
            Dim descritor = New DALDTOs.DtoDescritoreDiaTempo(row.Try(Descritore.Columns.Pk_Descritor, 0), row.Try(Dominio.Columns.Pk_Dominio, 0), row.Try(Conteudo.Columns.Pk_Conteudo, 0), row.Try("nomeDescritor"), row.Try("nomeDominio"), row.Try("nomeConteudo"), idTempo, row.Try(DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), idTurma)
            lista.Add(descritor)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Loads the Dominio record by primary key through the SubSonic active-record constructor and
    ''' returns its disciplina foreign key.
    ''' </summary>
    Public Function GetIDDisciplinaByIDDominio(idDominio As Integer) As Integer
        Dim registoDominio As New DALENSINOBASICO.Dominio(idDominio)
        Return registoDominio.Fk_Disciplina
    End Function


    ''' <summary>
    ''' Builds one DtoAnosDescritores per school-year name of the nivel. Only the year id comes from
    ''' the database; the other constructor arguments are fixed at 0, False and 0.
    ''' </summary>
    Public Function GetListAnosDescritores(idNivel As Integer) As List(Of DALDTOs.DtoAnosDescritores)
        Dim lista As New List(Of DALDTOs.DtoAnosDescritores)
        ' This uses the DALIDENT provider, not the DB used by the planning queries. Entries whose
        ' Designacao is "P6" are excluded from the list.
        Dim anos As DALIDENT.NomeAnoEscolarCollection = DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).And(DALIDENT.NomeAnoEscolar.Columns.Designacao).IsNotEqualTo("P6").ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

        For Each anoescolar As DALIDENT.NomeAnoEscolar In anos

            lista.Add(New DALDTOs.DtoAnosDescritores(0, False, anoescolar.Pk_NomeAnoEscolar, 0))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Collects the disciplina id of each item whose Fk_OfertaTurno is not 0, keeping input order
    ''' and duplicates. For example, items (disc 5, oferta 2), (disc 7, oferta 0), (disc 5, oferta
    ''' 3) give [5, 5]. An empty input returns a new empty list.
    ''' </summary>
    Private Function BuildList(disciplinas As List(Of DALDTOs.DTOHorarioDatasDetalhesCaderneta)) As List(Of Integer)
        If disciplinas.Count = 0 Then
            Return New List(Of Integer)
        Else
            Dim result As New List(Of Integer)
            For Each item In disciplinas.FindAll(Function(x) x.Fk_OfertaTurno <> 0)
                result.Add(item.Fk_disciplina)
            Next
            Return result
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as any id in l is also the Fk_disciplina of some item in l1. If either
    ''' list is empty, or they share no id, it returns False.
    ''' </summary>
    Private Function verificaSeListaTempoElemtosDeOutraLista(ByVal l As List(Of Integer), l1 As List(Of DALDTOs.DTOHorarioDatasDetalhesCaderneta)) As Boolean
        ' Select is lazy, so each Contains call below walks l1 again. The work grows with the size
        ' of l times the size of l1.
        Dim listaDisciplinas As IEnumerable(Of Integer) = l1.Select(Function(x) x.Fk_disciplina)
        For Each element As Integer In l
            If (listaDisciplinas.Contains(element)) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
