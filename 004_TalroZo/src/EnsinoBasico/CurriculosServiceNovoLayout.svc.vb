' Maintains a course's curriculum matrix rows (MatrizCurricular) and their per-school-year
' distribution rows (DistribuicaoCurricular) through SubSonic record objects, for third-cycle, CEF
' and optional or citizenship disciplines. The saving methods take DTOs edited elsewhere and set a
' few fields on records built from the DTO keys. They batch-save distributions before matrices
' and, when asked, hand a "matrix#year" to hours map to ActualizaCargaHorariaNasTurmas. The
' creating methods insert one matrix per new discipline, insert its distribution rows, and return
' DTOs describing what was created. They end with one ActualizaDisciplinasTurmas call over all the
' new matrix keys. DaListaDisciplinasECargaHorariaOpt reads active matrices and their
' distributions back into DTOs.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports System.ServiceModel
Imports TalroZo.DALDTOs
Imports System.Web.Script.Services

Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports SubSonic
Imports DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALIDENT



Namespace EnsinoBasico
Partial Public Class CurriculosServiceNovoLayout

    ''' <summary>
    ''' Each DTO carries one matrix key and three distribution keys, one per year of the cycle. This
    ''' updates the matrix's option group, pauta flag and order, and sets each year's hours and a
    ''' single shared evaluation type.
    ''' </summary>
    Public Sub GravaDistribuicaoCurricularTerCiclo(ByVal distribuicao As List(Of DTODisciplinasTurmas3Ciclo), ByVal anoLectivo As Integer, ByVal alteraTempos As Boolean)

        Dim colecDistribuicao As New DistribuicaoCurricularCollection
        Dim colecMatriz As New MatrizCurricularCollection
        Dim colecMatrizActualizada As New MatrizCurricularCollection


        ' Keyed by "matrix key#year key", valued with the new hours, so each matrix/year pair is
        ' pushed to the classes once.
        Dim mapaTurmasAActualizar As New Generic.Dictionary(Of String, Double)

        For Each dtoDisciplinas As DTODisciplinasTurmas3Ciclo In distribuicao

            Dim matriz As MatrizCurricular
            Dim distribuicao7oAno, distribuicao8oAno, distribuicao9oAno As DistribuicaoCurricular

            ' Only the three fields set here are taken from the DTO; the record is identified by
            ' Pk_MatrizCurricular.
            matriz = New MatrizCurricular(dtoDisciplinas.Pk_MatrizCurricular) With {.Fk_GrupoOpcaoDisciplinar = dtoDisciplinas.Fk_GrupoOpcaoDisciplinar,
                                                .MostraDisciplinaNaPauta = dtoDisciplinas.MostraDisciplinaNaPauta, .Ordem = dtoDisciplinas.Ordem}
            colecMatrizActualizada.Add(matriz)

            distribuicao7oAno = New DistribuicaoCurricular(dtoDisciplinas.Pk_DistribuicaoCurricularSetAno)
            distribuicao8oAno = New DistribuicaoCurricular(dtoDisciplinas.Pk_DistribuicaoCurricularOitAno)
            distribuicao9oAno = New DistribuicaoCurricular(dtoDisciplinas.Pk_DistribuicaoCurricularNonAno)

            distribuicao7oAno.CargaHoraria = dtoDisciplinas.CargaHorariaSetAno
            distribuicao8oAno.CargaHoraria = dtoDisciplinas.CargaHorariaOitAno
            distribuicao9oAno.CargaHoraria = dtoDisciplinas.CargaHorariaNonAno

            distribuicao7oAno.Fk_TipoAvaliacao = dtoDisciplinas.FK_TipoAvaliacao
            distribuicao8oAno.Fk_TipoAvaliacao = dtoDisciplinas.FK_TipoAvaliacao
            distribuicao9oAno.Fk_TipoAvaliacao = dtoDisciplinas.FK_TipoAvaliacao

            ' The map lines below read Fk_MatrizCurricular and Fk_Ano, which this method never
            ' sets, so they rely on the values held by the record built from its primary key. For
            ' example, matrix 42 in year 12 gives the key "42#12". A repeated key is overwritten,
            ' so the last DTO's hours win.
            colecDistribuicao.Add(distribuicao7oAno)
            colecDistribuicao.Add(distribuicao8oAno)
            colecDistribuicao.Add(distribuicao9oAno)

            'Guarda as turmas que têm que ser actualizadas 
            mapaTurmasAActualizar.Item(distribuicao7oAno.Fk_MatrizCurricular & "#" & distribuicao7oAno.Fk_Ano) = dtoDisciplinas.CargaHorariaSetAno
            mapaTurmasAActualizar.Item(distribuicao8oAno.Fk_MatrizCurricular & "#" & distribuicao8oAno.Fk_Ano) = dtoDisciplinas.CargaHorariaOitAno
            mapaTurmasAActualizar.Item(distribuicao9oAno.Fk_MatrizCurricular & "#" & distribuicao9oAno.Fk_Ano) = dtoDisciplinas.CargaHorariaNonAno

        Next

        ' Distributions are saved first, then matrices; both are stored before any class is
        ' updated below.
        colecDistribuicao.BatchSave()

        colecMatrizActualizada.BatchSave()

        ' When alteraTempos is False the new hours are stored only in the curriculum, and the map
        ' is discarded.
        If alteraTempos Then
            ActualizaCargaHorariaNasTurmas(mapaTurmasAActualizar, anoLectivo)
        End If

    End Sub

    ''' <summary>
    ''' Each entry of lista is discipline key to discipline name. ordem is the order given to the
    ''' first new discipline and grows by one per discipline, so the new disciplines get consecutive
    ''' order values.
    ''' </summary>
    Public Function GravaMatrizEDistribuicaoNovasDisciplinasTerCiclo(ByVal lista As Generic.Dictionary(Of Integer, String), ByVal pkCurso As Integer, ByVal fkEscola As Integer, ByVal ordem As Integer, ByVal anoLectivo As Integer, ByVal user As String, ByVal ip As String) As Generic.List(Of DTODisciplinasTurmas3Ciclo)

        Dim listaADevolver As New List(Of DTODisciplinasTurmas3Ciclo)
        ' Every distribution row created here, and every returned DTO, uses this evaluation type.
        Dim tipoAvaliacao As Integer = 1 'Nota Numerica


        Dim listaPk As New List(Of Integer)

        For Each disciplina As KeyValuePair(Of Integer, String) In lista
            Dim matriz As New MatrizCurricular

            'Grava matriz
            matriz.CargaHorariaTotal = 0
            matriz.Categoria = ""
            matriz.Fk_Curso = pkCurso
            matriz.Fk_Disciplina = disciplina.Key
            matriz.Fk_GrupoOpcaoDisciplinar = 0
            matriz.Ordem = ordem
            matriz.SubCategoria = ""
            matriz.MostraDisciplinaNaPauta = True
            matriz.DisciplinaActiva = True
            matriz.MostraEmRegistosAvaliacao = True
            ' The matrix must be saved before the distribution loop, because its
            ' Pk_MatrizCurricular is read as the distribution's foreign key.
            matriz.Save(UtilService.BuildBySubSonic(user, ip, 50))

            'Grava Distribuição


            Dim cargaHoraria7Ano As Integer = 0
            Dim cargaHoraria8Ano As Integer = 0
            Dim cargaHoraria9Ano As Integer = 0

            Dim pkDistribuicao7Ano As Integer = 0
            Dim pkDistribuicao8Ano As Integer = 0
            Dim pkDistribuicao9Ano As Integer = 0

            Dim ordemDistribuicao As Integer = 0

            ' The loop runs for Fk_Ano 11, 12 and 13 (the bound 3 * 3 + 4 is 13). That gives three
            ' rows per discipline with Ordem 0, 1 and 2.
            Dim contaDistribuicao As Integer = 11

            While contaDistribuicao <= 3 * 3 + 4
                Dim distribuicao As New DistribuicaoCurricular
                distribuicao.CargaHoraria = 0
                distribuicao.Fk_Ano = contaDistribuicao
                distribuicao.Fk_Escola = fkEscola
                distribuicao.Fk_MatrizCurricular = matriz.Pk_MatrizCurricular
                distribuicao.Fk_TipoAvaliacao = tipoAvaliacao
                distribuicao.Ordem = ordemDistribuicao

                distribuicao.Save(UtilService.BuildBySubSonic(user, ip, 50))

                ' Year 11 (3 * 3 + 2) fills the 7th-year key, 12 the 8th and 13 the 9th. The keys
                ' are read after Save, once the row has its own primary key.
                Select Case contaDistribuicao
                    Case 3 * 3 + 2
                        pkDistribuicao7Ano = distribuicao.Pk_DistribuicaoCurricular
                    Case 3 * 3 + 3
                        pkDistribuicao8Ano = distribuicao.Pk_DistribuicaoCurricular
                    Case 3 * 3 + 4
                        pkDistribuicao9Ano = distribuicao.Pk_DistribuicaoCurricular
                End Select
                ordemDistribuicao = ordemDistribuicao + 1
                contaDistribuicao = contaDistribuicao + 1
            End While

            ' The returned DTO mirrors what was just stored: group 0, zero hours, the three new
            ' distribution keys and this discipline's order.
            listaADevolver.Add(New DTODisciplinasTurmas3Ciclo(pkCurso, disciplina.Key, disciplina.Value,
                                                          matriz.Fk_GrupoOpcaoDisciplinar,
                                                          matriz.Pk_MatrizCurricular, cargaHoraria7Ano, pkDistribuicao7Ano, cargaHoraria8Ano, pkDistribuicao8Ano, cargaHoraria9Ano, pkDistribuicao9Ano, ordem, tipoAvaliacao,
                                                          matriz.MostraDisciplinaNaPauta, matriz.MostraEmRegistosAvaliacao))

            ordem = ordem + 1
            listaPk.Add(matriz.Pk_MatrizCurricular)
        Next

        ' Called once, after every matrix is saved, with all new matrix keys. With an empty lista
        ' it still runs, with an empty list.
        ActualizaDisciplinasTurmas(listaPk, anoLectivo, user, ip)

        Return listaADevolver

    End Function

    ''' <summary>
    ''' The CEF variant has at most two years per discipline. It changes only hours on the
    ''' distributions, plus the pauta flag and order on the matrix. Unlike the third-cycle version,
    ''' it does not touch the option group or the evaluation type.
    ''' </summary>
    Public Sub GravaDistribuicaoCurricularCEF(ByVal distribuicao As List(Of DTODisciplinasTurmasCEF), ByVal anoLectivo As Integer, ByVal alteraTempos As Boolean)

        Dim colecDistribuicao As New DistribuicaoCurricularCollection
        Dim colecMatriz As New MatrizCurricularCollection

        Dim mapaTurmasAActualizar As New Generic.Dictionary(Of String, Double)

        For Each dtoDisciplinas As DTODisciplinasTurmasCEF In distribuicao

            Dim distribuicao1Ano As DistribuicaoCurricular
            Dim distribuicao2Ano As DistribuicaoCurricular
            Dim matriz As MatrizCurricular


            ' The 2nd-year row is always updated and always added to the map.
            distribuicao2Ano = New DistribuicaoCurricular(dtoDisciplinas.Pk_DistribuicaoCurricular2Ano)
            distribuicao2Ano.CargaHoraria = dtoDisciplinas.CargaHoraria2Ano
            colecDistribuicao.Add(distribuicao2Ano)
            mapaTurmasAActualizar.Item(distribuicao2Ano.Fk_MatrizCurricular & "#" & distribuicao2Ano.Fk_Ano) = dtoDisciplinas.CargaHoraria2Ano



            matriz = New MatrizCurricular(dtoDisciplinas.Pk_MatrizCurricular)
            matriz.MostraDisciplinaNaPauta = dtoDisciplinas.MostraDisciplinaNaPauta
            matriz.Ordem = dtoDisciplinas.Ordem
            colecMatriz.Add(matriz)


            ' A zero 1st-year key means the discipline has no 1st-year row. Nothing is saved for
            ' it, and no class hours are pushed for that year.
            If dtoDisciplinas.Pk_DistribuicaoCurricular1Ano = 0 Then
            Else
                distribuicao1Ano = New DistribuicaoCurricular(dtoDisciplinas.Pk_DistribuicaoCurricular1Ano)
                distribuicao1Ano.CargaHoraria = dtoDisciplinas.CargaHoraria1Ano
                colecDistribuicao.Add(distribuicao1Ano)
                mapaTurmasAActualizar.Item(distribuicao1Ano.Fk_MatrizCurricular & "#" & distribuicao1Ano.Fk_Ano) = dtoDisciplinas.CargaHoraria1Ano
            End If
        Next

        ' Same order as the third-cycle save: distributions, then matrices, then the optional
        ' class update.
        colecDistribuicao.BatchSave()

        colecMatriz.BatchSave()

        If alteraTempos Then
            ActualizaCargaHorariaNasTurmas(mapaTurmasAActualizar, anoLectivo)
        End If

    End Sub

    ''' <summary>
    ''' Two queries are run. The first gets the course's active disciplines (DisciplinaActiva not 0)
    ''' joined with their names, ordered by Ordem. The second gets every distribution row of those
    ''' matrices. The two are then matched in memory by matrix key.
    ''' </summary>
    Public Function DaListaDisciplinasECargaHorariaOpt(ByVal idCurso As Integer) As Generic.List(Of DTODisciplinasTurmasOpt)

        Dim lista As New Generic.List(Of DTODisciplinasTurmasOpt)

        Using dtDisciplinas As DataTable = _
                DB.Select(MatrizCurricular.Columns.Fk_Curso + " FK_Curso",
                          MatrizCurricular.Columns.Fk_Disciplina + " FK_Disciplina",
                          Disciplina.Columns.NomeExtenso + " Disciplina",
                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " FK_GrupoOpcaoDisciplinar",
                          MatrizCurricular.Columns.Pk_MatrizCurricular + " PK_MatrizCurricular",
                          MatrizCurricular.Columns.Ordem + " Ordem", MatrizCurricular.Columns.MostraDisciplinaNaPauta + " MostraNaPauta",
                          MatrizCurricular.Columns.MostraEmRegistosAvaliacao + " MostraEmRegistosAvaliacao").From(Disciplina.Schema).InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
                .OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet.Tables(0)

            'Verifica se tem distribuição 
            Using dtDistribuicao As DataTable = _
                DB.Select(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular + " PK_DistribuicaoCurricular",
                          DistribuicaoCurricular.Columns.Fk_TipoAvaliacao + " FK_TipoAvaliacao", DistribuicaoCurricular.Columns.CargaHoraria + " CargaHoraria",
                          DistribuicaoCurricular.Columns.Fk_MatrizCurricular + " FK_MatrizCurricular").From(DistribuicaoCurricular.Schema).Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(dtDisciplinas.Distinct("PK_MatrizCurricular")) _
                .ExecuteDataSet.Tables(0)

                ' Rows come out in matrix order, so the returned list follows the course's Ordem.
                For Each rowDisciplina As DataRow In dtDisciplinas.Rows
                    Dim pkMatriz As Integer = DataRows.Try(rowDisciplina, "PK_MatrizCurricular", 0)
                    Dim pkDistribuicao As Integer = 0
                    Dim tipoAvaliacao As Integer = 0
                    Dim cargaHoaraia As Double = 0

                    ' If a matrix has several distribution rows, each overwrites the previous
                    ' values, so the last one selected wins. With none, the key, evaluation type
                    ' and hours stay 0.
                    For Each dist As DataRow In dtDistribuicao.Select("FK_MatrizCurricular = " & pkMatriz)
                        pkDistribuicao = DataRows.Try(dist, "PK_DistribuicaoCurricular", 0)
                        tipoAvaliacao = DataRows.Try(dist, "FK_TipoAvaliacao", 0)
                        cargaHoaraia = DataRows.Try(Of Double)(dist, "CargaHoraria", 0)
                    Next
                    lista.Add(New DTODisciplinasTurmasOpt(DataRows.Try(rowDisciplina, "FK_Curso", 0), DataRows.Try(rowDisciplina, "FK_Disciplina", 0),
                                                          DataRows.Try(rowDisciplina, "Disciplina"), DataRows.Try(rowDisciplina, "FK_GrupoOpcaoDisciplinar", 0),
                                                          pkMatriz, pkDistribuicao, DataRows.Try(rowDisciplina, "Ordem", 0), tipoAvaliacao, _
                                                          DataRows.Try(Of Boolean)(rowDisciplina, "MostraNaPauta", False), cargaHoaraia, DataRows.Try(Of Boolean)(rowDisciplina, "MostraEmRegistosAvaliacao", True)))
                Next
            End Using
        End Using

        Return lista
    End Function

    ''' <summary>
    ''' Grava o Tipo de Avaliação das disciplinas  
    ''' </summary>
    ''' <param name="distribuicao"></param>
    ''' <param name="user"></param>
    ''' <param name="ip"></param>
    Public Sub GravaTipoAvaliacaoDisciplinasOpt(ByVal distribuicao As List(Of DTODisciplinasTurmasOpt), ByVal user As String, ByVal ip As String)

        Dim colecDistribuicao As New DistribuicaoCurricularCollection
        Dim colecMatriz As New MatrizCurricularCollection


        For Each dtoDisciplinas As DTODisciplinasTurmasOpt In distribuicao

            Dim distribuicao1Ano As DistribuicaoCurricular
            Dim matriz As MatrizCurricular


            ' Each DTO updates a single distribution row's evaluation type and hours, plus its
            ' matrix's pauta flag and order.
            distribuicao1Ano = New DistribuicaoCurricular(dtoDisciplinas.Pk_DistribuicaoCurricular)
            distribuicao1Ano.Fk_TipoAvaliacao = dtoDisciplinas.FK_TipoAvaliacao
            distribuicao1Ano.CargaHoraria = dtoDisciplinas.CargaHoraria
            colecDistribuicao.Add(distribuicao1Ano)


            matriz = New MatrizCurricular(dtoDisciplinas.Pk_MatrizCurricular)
            matriz.MostraDisciplinaNaPauta = dtoDisciplinas.MostraDisciplinaNaPauta
            matriz.Ordem = dtoDisciplinas.Ordem
            colecMatriz.Add(matriz)

        Next

        ' Unlike the other save methods, both batches here receive the audit object built from
        ' user and ip. Class hours are not pushed to classes by this method.
        colecDistribuicao.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

        colecMatriz.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))


    End Sub

    ''' <summary>
    ''' Creates disciplines whose rows use evaluation type 5, with one distribution per school year
    ''' of the given teaching level rather than a fixed three.
    ''' </summary>
    Public Function GravaMatrizEDistribuicaoNovasDisciplinasOptOuCid(ByVal lista As Generic.Dictionary(Of Integer, String), ByVal pkCurso As Integer, ByVal fkEscola As Integer, ByVal ordem As Integer, ByVal fkNivelEnsino As Integer, ByVal anoLectivo As Integer, ByVal user As String, ByVal ip As String) As Generic.List(Of DTODisciplinasTurmasOpt)

        Dim listaADevolver As New List(Of DTODisciplinasTurmasOpt)
        Dim tipoAvaliacao As Integer = 5 'Cidadania

        Dim listaPk As New List(Of Integer)

        'Decide o nr de anos a criar
        Dim colNomeAnoEscolar = New NomeAnoEscolarCollection().Where(NomeAnoEscolar.Columns.Fk_NivelEnsino, fkNivelEnsino).Load()

        ' The years for fkNivelEnsino are loaded once, before the loop, and reused for every
        ' discipline.
        For Each disciplina As KeyValuePair(Of Integer, String) In lista
            Dim matriz As New MatrizCurricular

            'Grava matriz
            matriz.CargaHorariaTotal = 0
            matriz.Categoria = ""
            matriz.Fk_Curso = pkCurso
            matriz.Fk_Disciplina = disciplina.Key
            matriz.Fk_GrupoOpcaoDisciplinar = 0
            matriz.Ordem = ordem
            matriz.SubCategoria = ""
            matriz.MostraDisciplinaNaPauta = True
            matriz.DisciplinaActiva = True
            matriz.MostraEmRegistosAvaliacao = True
            matriz.Save(UtilService.BuildBySubSonic(user, ip, 50))

            'Grava Distribuição
            For Each ano As NomeAnoEscolar In colNomeAnoEscolar
                ' One row is created per school year, with Fk_Ano set to that year's key. Ordem is
                ' the discipline's own order, not a per-year counter as in the third-cycle method.
                Dim distribuicao As New DistribuicaoCurricular

                distribuicao.CargaHoraria = 0
                distribuicao.Fk_Ano = ano.Pk_NomeAnoEscolar
                distribuicao.Fk_Escola = fkEscola
                distribuicao.Fk_MatrizCurricular = matriz.Pk_MatrizCurricular
                distribuicao.Fk_TipoAvaliacao = tipoAvaliacao
                distribuicao.Ordem = ordem

                distribuicao.Save(UtilService.BuildBySubSonic(user, ip, 50))

                ' One DTO is returned per distribution, not per discipline; for example, 2
                ' disciplines at a level with 3 years give 6 DTOs. Hours come from
                ' CargaHorariaTotal, which was set to 0 above. If the level has no years, the
                ' matrix is still saved and its key still passed on, but no DTO is returned for
                ' it.
                listaADevolver.Add(New DTODisciplinasTurmasOpt(pkCurso, disciplina.Key, disciplina.Value,
                                                          matriz.Fk_GrupoOpcaoDisciplinar,
                                                          matriz.Pk_MatrizCurricular, distribuicao.Pk_DistribuicaoCurricular, ordem, tipoAvaliacao,
                                                          matriz.MostraDisciplinaNaPauta, matriz.CargaHorariaTotal, matriz.MostraEmRegistosAvaliacao))
            Next

            ordem = ordem + 1
            listaPk.Add(matriz.Pk_MatrizCurricular)
        Next

        ' As in the third-cycle method, the classes are updated once, after all matrices and
        ' distributions exist.
        ActualizaDisciplinasTurmas(listaPk, anoLectivo, user, ip)

        Return listaADevolver

    End Function

End Class

End Namespace
