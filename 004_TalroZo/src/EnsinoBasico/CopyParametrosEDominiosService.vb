Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Public Class CopyParametrosEDominiosService
#Region "Classes"

    ''' <summary>
    ''' Flat record carried from the Get methods to the Save methods. One shape serves basic,
    ''' secondary and professional rows, so each path fills and reads only some of the properties.
    ''' Basic rows leave CodigoParametro and IdTipo unset, and secondary rows leave OrdemParametro
    ''' unset.
    ''' </summary>
    Public Class rParametroEDominio
        Public Property IdParametro As Integer
        Public Property CodigoParametro As String
        Public Property OrdemParametro As Integer
        Public Property Parametro As String
        Public Property IdDominio As Integer
        Public Property AbreviaturaArea As String
        Public Property DescricaoArea As String
        Public Property CodigoArea As String
        Public Property OrdemArea As Integer
        ''' <summary>
        ''' Starts as an empty list on each new instance. Nothing in this class fills it or reads
        ''' it.
        ''' </summary>
        Public Property Anos As New List(Of rDisponiblidadeAno)
        Public Property ESecundario As Boolean
        ''' <summary>
        ''' Defaults to EnsinoBasico. GetAllDataProfissional overwrites it with AppItem.Ident on
        ''' each row it keeps.
        ''' </summary>
        Public Property App As AppItem = AppItem.EnsinoBasico

        ''' <summary>
        ''' Only the Get methods set the fields below. SaveBasico and SaveSecundario match on
        ''' IdDisciplina, IdGrupoOpcaoDisciplinar and IdTipo, not on IdMatrizCurricular, because the
        ''' origin course's matrix ids do not exist in the destination course.
        ''' </summary>
        Public Property IdMatrizCurricular As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupoOpcaoDisciplinar As Integer
        Public Property IdTipo As Integer
        Public Property Disciplina As String
    End Class

    ''' <summary>
    ''' Pairs a school year id with an availability flag for a parameter.
    ''' </summary>
    Public Class rDisponiblidadeAno
        Public Property IdAno As Integer
        Public Property Disponivel As Boolean
    End Class

    ''' <summary>
    ''' Typed target for GetMatrizCurso's ExecuteTypedList. The property names must equal the
    ''' selected column names for the mapping to fill them.
    ''' </summary>
    Public Class MatrizCurso
        Public Property Pk_MatrizCurricular As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
    End Class

#End Region

#Region "Save"

    ' Gravar
    Public Shared Sub SaveDominiosEParametros(idCursoDestino As Integer, anoLetivo As Integer, lToCopy As List(Of rParametroEDominio), user As String)

        ' Only the destination course's Fk_NivelEnsino is used here. It selects which domains
        ' already exist and, below, which save path runs.
        Dim oCurso = New GalmelioDal.DALENSINOBASICO.Curso(idCursoDestino)

        ' Converted to a List so that newly created domains can be appended and found by later
        ' lookups in this method and in SaveBasico or SaveSecundario.
        Dim dominios As List(Of GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina) = GetDominiosExistentes(oCurso.Fk_NivelEnsino, anoLetivo).ToList()

        ' Se não existir o dominio, o mesmo é criado
        ' Para exclusão de duplicados com o codigo do parametro e area
        Dim dominiosToCreate = (From l In lToCopy Select l.CodigoArea, l.AbreviaturaArea, l.DescricaoArea, l.OrdemArea).Distinct()
        ' Domains are matched only by Codigo within the course's level and year. The abbreviation,
        ' description and order of an existing domain are left untouched even if the copied values
        ' differ.
        For Each relacao In dominiosToCreate

            ' In VB, Nothing compares equal to "", so entries whose source parameter had no area
            ' are skipped here. Those entries are later saved with area 0.
            If relacao.CodigoArea = "" Then Continue For

            ' Find returns the first domain with that Codigo. If two domains of the same level and
            ' year share a code, the later ones are never used.
            Dim oDominio = dominios.Find(Function(x) x.Codigo = relacao.CodigoArea)
            If oDominio Is Nothing Then
                oDominio = New GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina()
                oDominio.Codigo = relacao.CodigoArea
                oDominio.AbreviaturaArea = relacao.AbreviaturaArea
                oDominio.AnoLectivoAreaParametro = anoLetivo
                oDominio.DescricaoArea = relacao.DescricaoArea
                oDominio.Fk_Escola = 1
                oDominio.Fk_NivelEnsino = oCurso.Fk_NivelEnsino
                oDominio.OrdemArea = relacao.OrdemArea
                oDominio.Save(user)
                ' Appending the saved domain lets a second entry with the same code reuse it
                ' instead of creating another. It also lets the save paths below resolve its Pk.
                dominios.Add(oDominio)
            End If
        Next

        ' A level of 5 sends the list to SaveSecundario; every other level goes to SaveBasico.
        ' Note that the two methods take user and anoLetivo in opposite order.
        If oCurso.Fk_NivelEnsino = 5 Then
            SaveSecundario(lToCopy, dominios, idCursoDestino, user, anoLetivo)
        Else
            SaveBasico(lToCopy, dominios, idCursoDestino, anoLetivo, user)
        End If


    End Sub

    ''' <summary>
    ''' Creates basic parameters on the destination course's curricular matrix, one per discipline,
    ''' group, parameter text and area. Each new parameter gets a year row for each year its matrix
    ''' has. Duplicates are detected both against the database and against parameters created
    ''' earlier in the same call.
    ''' </summary>
    Public Shared Sub SaveBasico(lParametros As List(Of rParametroEDominio), dominios As List(Of GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina), idCursoDestino As Integer, anoLetivo As Integer, user As String)

        ' Ir buscar as disciplinas
        Dim data = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).
            From(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Schema).
            Where(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCursoDestino).
            ExecuteDataSet().Tables(0)

        ' IdTipo and CodigoParametro are selected but not used in the matching below. Two entries
        ' that differ only in those fields produce one parameter: the second finds the first in
        ' the parametros list and is skipped.
        Dim relacoes = (From l In lParametros Select l.IdDisciplina, l.IdGrupoOpcaoDisciplinar, l.IdTipo, l.Parametro, l.CodigoParametro, l.OrdemParametro, l.CodigoArea).Distinct()

        ' The distinct matrix ids of the destination course restrict the existing-parameter query
        ' to this course.
        Dim lIdMatriz = MilaLia.Core.Extensions.Data.DataTables.Distinct(data, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)
        ' Only parameters of this year and AppItem.EnsinoBasico on those matrices count as
        ' existing. The list grows as parameters are created.
        Dim parametros As List(Of GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina) = GetParametrosBasicoExistentes(lIdMatriz, anoLetivo).ToList()

        ' Entries whose discipline and group have no row in the destination matrix are dropped
        ' silently by the check below.
        For Each relacao In relacoes

            Dim parametro = relacao.Parametro

            ' Para cada disciplina do curso, verifica qual o ID da matriz, 
            ' só deve criar o parametro uma vez por disciplina
            Dim rowsMatriz As DataRow()
            ' The filter is DataTable.Select syntax built from two integers, for example
            ' "Fk_Disciplina = 12 AND Fk_GrupoOpcaoDisciplinar = 3". If several rows match, only
            ' the first row's matrix id is used.
            rowsMatriz = data.Select(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & relacao.IdDisciplina & " AND " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & relacao.IdGrupoOpcaoDisciplinar)
            If rowsMatriz.Length = 0 Then Continue For

            ' Ir buscar o dominio a partir do codigo
            Dim codigoArea = relacao.CodigoArea
            ' codigoArea is copied into a local so the lambda captures a plain value. An entry
            ' with no area code finds no domain and is handled as area 0.
            Dim oDominio = dominios.Find(Function(x) x.Codigo = codigoArea)

            ' The existence check must use the same area value the new parameter would get. That
            ' is 0 when there is no domain, otherwise the domain's Pk. This keeps the same text
            ' under two different areas as two parameters.
            If oDominio Is Nothing Then
                Dim oParametroBasico = parametros.Find(Function(x) x.Parametro = parametro And x.Fk_MatrizCurricular = (rowsMatriz.First().Try(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)) And x.Fk_AreaParametroCurriculoDisciplina = 0)
                If oParametroBasico IsNot Nothing Then Continue For
            Else
                Dim oParametroBasico = parametros.Find(Function(x) x.Parametro = parametro And x.Fk_MatrizCurricular = (rowsMatriz.First().Try(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)) And x.Fk_AreaParametroCurriculoDisciplina = oDominio.Pk_AreaParametroCurriculoDisciplina)
                If oParametroBasico IsNot Nothing Then Continue For
            End If


            ' Criar o parametro
            Dim oParam = New GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina()
            oParam.AnoLectivoParametro = anoLetivo
            ' A domain created earlier in SaveDominiosEParametros is used here through its Pk
            ' after its Save.
            oParam.Fk_AreaParametroCurriculoDisciplina = If(oDominio Is Nothing, 0, oDominio.Pk_AreaParametroCurriculoDisciplina)
            ' This is the same first matching matrix row used in the existence check. The saved
            ' parameter and the duplicate test therefore refer to the same matrix.
            oParam.Fk_MatrizCurricular = rowsMatriz.First().Try(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
            oParam.OrdemParametro = relacao.OrdemParametro
            oParam.Parametro = relacao.Parametro
            oParam.AppItem = AppItem.EnsinoBasico
            ' The parameter is saved before its year rows because each year row stores
            ' oParam.Pk_ParametroCurriculoDisciplina as its foreign key.
            oParam.Save(user)

            ' Associar aos anos que a matriz tem
            For Each ano In ReplicaDominiosEParametrosServices.GetListaAnosMatriz(oParam.Fk_MatrizCurricular)
                ' One year row per year returned for the matrix, each marked available. Which
                ' years are returned is decided by
                ' ReplicaDominiosEParametrosServices.GetListaAnosMatriz.
                Dim oAno = New GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar()
                oAno.Fk_AnoEscolar = ano
                oAno.Disponivel = True
                oAno.Fk_Parametro = oParam.Pk_ParametroCurriculoDisciplina
                oAno.AppItem = AppItem.EnsinoBasico
                oAno.Save()
            Next

            ' Adding the new parameter makes later entries with the same text, matrix and area hit
            ' the existence check and be skipped.
            parametros.Add(oParam)
        Next

    End Sub

    ''' <summary>
    ''' Creates secondary parameters keyed by discipline, group and discipline type, not by matrix
    ''' id. Each new parameter gets available year rows 14, 15 and 16. Arguments come in the order
    ''' user, anoLetivo, the reverse of SaveBasico.
    ''' </summary>
    Public Shared Sub SaveSecundario(lParametros As List(Of rParametroEDominio), dominios As List(Of GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina), idCursoDestino As Integer, user As String, anoLetivo As Integer)

        ' Ir buscar as disciplinas
        Dim data = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, GalmelioDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
            From(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Schema).
            InnerJoin(GalmelioDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
            Where(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCursoDestino).
            ExecuteDataSet().Tables(0)

        ' Unlike the basic path, IdTipo is part of the match here, so the same text for two types
        ' of one discipline creates two parameters.
        Dim relacoes = (From l In lParametros Select l.IdDisciplina, l.IdGrupoOpcaoDisciplinar, l.IdTipo, l.Parametro, l.CodigoParametro, l.OrdemParametro, l.CodigoArea).Distinct()

        ' Existing secondary parameters are loaded for the whole year, not just this course. A
        ' parameter with the same discipline, group, type, text and area from any course of that
        ' year stops creation here.
        Dim parametros As List(Of GalmelioDal.DALENSINOBASICO.ParametroSecundario) = GetParametrosSecundarioExistentes(anoLetivo).ToList()

        For Each relacao In relacoes

            Dim parametro = relacao.Parametro
            Dim idDisciplina = relacao.IdDisciplina
            Dim idGrupoOpcaoDisciplinar = relacao.IdGrupoOpcaoDisciplinar
            Dim idTipoDisciplina = relacao.IdTipo

            ' Para cada disciplina do curso, verifica qual o ID da matriz, 
            ' só deve criar o parametro uma vez por disciplina
            Dim rowsMatriz As DataRow()
            ' The destination matrix row must exist for this discipline, group and type. The type
            ' comes from the inner join with the type-correspondence table, so a matrix row
            ' without a type never matches.
            rowsMatriz = data.Select(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & relacao.IdDisciplina & " AND " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & relacao.IdGrupoOpcaoDisciplinar & " AND " & GalmelioDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = " & relacao.IdTipo)
            If rowsMatriz.Length = 0 Then Continue For

            ' Ir buscar o dominio a partir do codigo
            Dim codigoArea = relacao.CodigoArea
            ' Resolved by Codigo, as in SaveBasico. Both the existence check and the saved record
            ' use 0 when no domain is found.
            Dim oDominio = dominios.Find(Function(x) x.Codigo = codigoArea)

            ' The lookup variable keeps the name oParametroBasico from the basic path, but it
            ' searches secondary parameters.
            If oDominio Is Nothing Then
                Dim oParametroBasico = parametros.Find(Function(x) x.Parametro = parametro And x.Fk_Disciplina = idDisciplina And x.Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar And x.Fk_TipoDisciplina = idTipoDisciplina And x.Fk_AreaParametro = 0)
                If oParametroBasico IsNot Nothing Then Continue For
            Else
                Dim oParametroBasico = parametros.Find(Function(x) x.Parametro = parametro And x.Fk_Disciplina = idDisciplina And x.Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar And x.Fk_TipoDisciplina = idTipoDisciplina And x.Fk_AreaParametro = oDominio.Pk_AreaParametroCurriculoDisciplina)
                If oParametroBasico IsNot Nothing Then Continue For
            End If


            ' Criar o parametro
            Dim oParam = New GalmelioDal.DALENSINOBASICO.ParametroSecundario()
            oParam.AnoLectivo = anoLetivo
            oParam.Codigo = relacao.CodigoParametro
            ' Fk_AreaParametro on the secondary record holds the Pk of the shared area table that
            ' SaveDominiosEParametros fills.
            oParam.Fk_AreaParametro = If(oDominio Is Nothing, 0, oDominio.Pk_AreaParametroCurriculoDisciplina)
            oParam.Fk_Disciplina = relacao.IdDisciplina
            oParam.Fk_GrupoOpcaoDisciplinar = relacao.IdGrupoOpcaoDisciplinar
            oParam.Fk_TipoDisciplina = relacao.IdTipo
            oParam.Parametro = relacao.Parametro
            ' The parameter is saved first so that Pk_ParametroSecundario can be written on the
            ' year rows below.
            oParam.Save(user)

            ' Associar aos anos que a matriz tem
            For ano As Integer = 14 To 16
                ' Three rows are created per new parameter, for year keys 14, 15 and 16, all
                ' available. This does not depend on the matrix, unlike SaveBasico.
                Dim oAno = New GalmelioDal.DALENSINOBASICO.ParametroSecundarioAnoEscolar()
                oAno.Fk_AnoEscolar = ano
                oAno.Disponivel = True
                oAno.Fk_Parametro = oParam.Pk_ParametroSecundario
                oAno.Save()
            Next

            ' Adding to the in-memory list turns a second identical entry in lParametros into a
            ' skip.
            parametros.Add(oParam)
        Next

    End Sub

#Region "Profissional"

    ''' <summary>
    ''' Domains are copied from the origin offer to the destination offer even when there is nothing
    ''' to copy. Only then does an empty or Nothing list end the call. Parameters are then created
    ''' against the merged destination domain list.
    ''' </summary>
    Public Shared Sub SaveDominiosEParametrosProfissional(numeroOfertaCursoOrigem As Integer, idCursoDestino As Integer, numeroOfertaCursoDestino As Integer, anoLetivo As Integer, lToCopy As List(Of rParametroEDominio), user As String)
        ' The returned list holds both the domains that already existed in the destination and the
        ' ones just created. SaveProfissional resolves descriptions against it.
        Dim lDominios = CopiarDominiosProfissionalEntreCursos(numeroOfertaCursoOrigem, numeroOfertaCursoDestino)

        If lToCopy Is Nothing OrElse Not lToCopy.Any() Then Exit Sub

        SaveProfissional(lToCopy, lDominios, idCursoDestino, numeroOfertaCursoDestino, user)
    End Sub

    ''' <summary>
    ''' Copies professional domains between two course offers. Domains are matched by Descricao, and
    ''' display order collisions are resolved by moving the copy down to the next free Ordem.
    ''' </summary>
    Public Shared Function CopiarDominiosProfissionalEntreCursos(numeroOfertaCursoOrigem As Integer, numeroOfertaCursoDestino As Integer) As List(Of GalmelioDal.DALIDENT.DominiosParaCriteriosProfissional)
        Dim dominiosService As New TalroZo.Profissional.DominiosService()

        ' Both lists come from DominiosService.GetDominios for an offer number. The destination
        ' list is then extended in place and returned.
        Dim lDominiosCursoOrigem As List(Of GalmelioDal.DALIDENT.DominiosParaCriteriosProfissional) = dominiosService.GetDominios(numeroOfertaCursoOrigem)
        Dim lDominiosCursoDestino As List(Of GalmelioDal.DALIDENT.DominiosParaCriteriosProfissional) = dominiosService.GetDominios(numeroOfertaCursoDestino)

        For Each dominio As GalmelioDal.DALIDENT.DominiosParaCriteriosProfissional In lDominiosCursoOrigem
            ' A domain without a description is never copied. A domain whose description already
            ' exists in the destination is reused rather than duplicated.
            If dominio.Descricao Is Nothing OrElse lDominiosCursoDestino.Any(Function(x) x.Descricao = dominio.Descricao) Then Continue For

            Dim oDominiosParaCriteriosProfissional As New GalmelioDal.DALIDENT.DominiosParaCriteriosProfissional()
            oDominiosParaCriteriosProfissional.Descricao = dominio.Descricao
            oDominiosParaCriteriosProfissional.Abreviatura = dominio.Abreviatura

            ' Starting from the origin order, the value is bumped until no destination domain uses
            ' it. For example, origin Ordem 2 with destination orders 1, 2 and 3 becomes 4.
            Dim ordemArea As Integer = dominio.Ordem
            ' ordemArea is re-read by the lambda on each test, so each increment is checked again
            ' against the growing destination list.
            While lDominiosCursoDestino.Any(Function(x) x.Ordem = ordemArea)
                ordemArea += 1
            End While

            oDominiosParaCriteriosProfissional.Ordem = ordemArea
            oDominiosParaCriteriosProfissional.NumeroOfertaCurso = numeroOfertaCursoDestino
            ' Save is called without a user, unlike the parameter records in this class.
            oDominiosParaCriteriosProfissional.Save()

            ' Appending before the next iteration keeps two copied domains from taking the same
            ' Ordem. It also keeps a repeated origin description from being copied twice.
            lDominiosCursoDestino.Add(oDominiosParaCriteriosProfissional)
        Next
        ' The list returned here contains every destination domain, old and new.
        Return (lDominiosCursoDestino)
    End Function

    ''' <summary>
    ''' Creates professional parameters on the destination course's matrix, tied to the destination
    ''' offer with AnoLectivoParametro 0. Each one gets three year rows whose availability comes
    ''' from the discipline's hours per year in the offer's classes.
    ''' </summary>
    Public Shared Sub SaveProfissional(lParametrosDominiosParaCriar As List(Of rParametroEDominio), dominios As List(Of GalmelioDal.DALIDENT.DominiosParaCriteriosProfissional), idCursoDestino As Integer, numeroOfertaCursoDestino As Integer, user As String)

        ' The destination matrix is read through a different data layer than the basic and
        ' secondary paths.
        Dim lMatrizCurso As List(Of MatrizCurso) = GetMatrizCurso(idCursoDestino)

        ' With no matrix rows, no entry could match, so nothing is created.
        If Not lMatrizCurso.Any() Then Exit Sub

        ' Class ids come ordered by Fk_Ano and are passed by position. ElementAtOrDefault gives 0
        ' for a missing position, so an offer with two classes passes 0 as the third id.
        Dim lTurmasCurso = DaIdsTurmasCurso(numeroOfertaCursoDestino)
        ' The returned rows carry Horas1Ano, Horas2Ano and Horas3Ano per discipline. These drive
        ' the year availability set for each new parameter below.
        Dim lDisciplinas As List(Of BriteRix.DALDTOs.DTODisciplinasCurso) = (New BriteRix.DAL.CursoService()).PreencheDisciplinasCursoDisponivel(lTurmasCurso.ElementAtOrDefault(0), lTurmasCurso.ElementAtOrDefault(1), lTurmasCurso.ElementAtOrDefault(2))

        Dim relacoes = (From l In lParametrosDominiosParaCriar Select l.IdDisciplina, l.IdGrupoOpcaoDisciplinar, l.IdTipo, l.Parametro, l.CodigoParametro, l.OrdemParametro, l.DescricaoArea).Distinct()
        Dim lParametrosProfissionalExistentes = GetParametrosProfissionalExistentes(numeroOfertaCursoDestino)

        ' The loop runs over the raw list, so repeated entries are removed only by the existence
        ' check against lParametrosProfissionalExistentes.
        For Each parametroProfissionalACriar In lParametrosDominiosParaCriar
            ' The first matrix row with the same discipline and group supplies the matrix id.
            ' Entries without one are skipped.
            Dim matriz = lMatrizCurso.Find(Function(x) x.Fk_Disciplina = parametroProfissionalACriar.IdDisciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = parametroProfissionalACriar.IdGrupoOpcaoDisciplinar)
            If matriz Is Nothing Then Continue For

            Dim idDisciplinaProfissional As Integer = matriz.Fk_Disciplina
            Dim idMatrizCurricular As Integer = matriz.Pk_MatrizCurricular

            Dim descricaoDominio = parametroProfissionalACriar.DescricaoArea

            ' A parameter whose domain description is not found in the destination list is saved
            ' with domain 0.
            Dim idDominio As Integer = 0

            ' Professional domains are matched by description, because GetAllDataProfissional does
            ' not fill CodigoArea.
            Dim oDominio = dominios.Find(Function(x) x.Descricao = descricaoDominio)
            If oDominio IsNot Nothing Then
                idDominio = oDominio.Pk_DominiosParaCriteriosProfissional
            End If

            Dim scd = parametroProfissionalACriar.Parametro

            ' The duplicate key is parameter text, discipline and domain, without the option
            ' group. The same text on one discipline in two groups yields only the first.
            If lParametrosProfissionalExistentes.Any(Function(x) x.Parametro = scd AndAlso x.IdDisciplina = idDisciplinaProfissional AndAlso x.IdDominio = idDominio) Then Continue For

            'Criar o parametro
            Dim oParam = New GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina()
            ' Year 0 is the value GetParametrosProfissionalExistentes filters on when it reloads
            ' these parameters for the offer.
            oParam.AnoLectivoParametro = 0
            oParam.Fk_AreaParametroCurriculoDisciplina = idDominio
            oParam.OrdemParametro = parametroProfissionalACriar.OrdemParametro
            oParam.Parametro = parametroProfissionalACriar.Parametro
            oParam.Fk_MatrizCurricular = idMatrizCurricular
            oParam.NumeroOfertaCurso = numeroOfertaCursoDestino
            ' AppItem is written as the literal 1, and every year row below gets the same value.
            oParam.AppItem = 1
            oParam.Save(user)

            ' Read after Save so that the year rows and the in-memory record carry the new Pk.
            Dim idParametroCurriculoDisciplina As Integer = oParam.Pk_ParametroCurriculoDisciplina

            Dim anosDisponiveis As New Dictionary(Of Integer, Boolean)
            Dim existeEmAno1 As Boolean = False
            Dim existeEmAno2 As Boolean = False
            Dim existeEmAno3 As Boolean = False

            ' Only the discipline id is compared, so hours from any group of that discipline
            ' count. For example, rows with Horas1Ano 30 and Horas2Ano 0 give year 101 available
            ' and years 102 and 103 unavailable.
            Dim lDisciplinasFiltradas = lDisciplinas.FindAll(Function(x) x.Fk_Disciplina = parametroProfissionalACriar.IdDisciplina)
            If lDisciplinasFiltradas IsNot Nothing AndAlso lDisciplinasFiltradas.Any() Then
                existeEmAno1 = lDisciplinasFiltradas.Any(Function(x) x.Horas1Ano > 0)
                existeEmAno2 = lDisciplinasFiltradas.Any(Function(x) x.Horas2Ano > 0)
                existeEmAno3 = lDisciplinasFiltradas.Any(Function(x) x.Horas3Ano > 0)
            End If
            ' Keys 101, 102 and 103 map in order to the first, second and third year hours. If no
            ' discipline row is found, all three are stored as unavailable.
            anosDisponiveis.Add(101, existeEmAno1)
            anosDisponiveis.Add(102, existeEmAno2)
            anosDisponiveis.Add(103, existeEmAno3)

            ' A row is written for each of the three years, available or not, unlike the basic and
            ' secondary paths, which write only available rows.
            For Each ano In anosDisponiveis
                Dim oAno = New GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar()
                oAno.Fk_AnoEscolar = ano.Key
                oAno.Disponivel = ano.Value
                oAno.Fk_Parametro = idParametroCurriculoDisciplina
                oAno.AppItem = 1
                oAno.Save()
            Next

            ' Only the fields the existence check reads are filled. A later entry with the same
            ' text, discipline and domain in this call is then skipped.
            Dim oParamAux = New rParametroEDominio
            oParamAux.IdParametro = idParametroCurriculoDisciplina
            oParamAux.Parametro = parametroProfissionalACriar.Parametro
            oParamAux.OrdemParametro = oParam.OrdemParametro
            oParamAux.IdDisciplina = idDisciplinaProfissional
            oParamAux.IdDominio = idDominio
            lParametrosProfissionalExistentes.Add(oParamAux)
        Next
    End Sub

    ''' <summary>
    ''' Lists the professional parameters of an offer, with their discipline, group and domain,
    ''' optionally limited to one matrix.
    ''' </summary>
    Public Shared Function GetParametrosProfissionalExistentes(numeroOfertaCurso As Integer, Optional idMatriz As Integer = 0) As List(Of rParametroEDominio)
        ' The inner join with the year table excludes parameters that have no year rows. DISTINCT
        ' collapses the several year rows of one parameter into one. Matrix and discipline come
        ' from the Ident database and domains from the Profissional database, each named through
        ' SQL.GetBdName.
        Dim cmd = "SELECT DISTINCT  p.PK_ParametroCurriculoDisciplina As IdParametro, p.FK_MatrizCurricular AS IdMatrizCurricular, p.Parametro, p.OrdemParametro, mc.fK_Disciplina As IdDisciplina, mc.FK_GrupoOpcaoDisciplinar As IdGrupoOpcaoDisciplinar, dp.Pk_DominiosParaCriteriosProfissional As IdDominio, dp.Abreviatura AS AbreviaturaArea, dp.Descricao AS DescricaoArea, dp.Ordem As OrdemArea " &
                   "FROM C_ParametroCurriculoDisciplina p JOIN " & SQL.GetBdName(BdItem.Ident) & ".dbo.C_MatrizCurricular mc ON mc.PK_MatrizCurricular = p.FK_MatrizCurricular JOIN " & SQL.GetBdName(BdItem.Ident) & ".dbo.C_Disciplina d ON mc.FK_Disciplina = d.PK_Disciplina " &
                   "JOIN C_ParametroCurriculoDisciplinaAnoEscolar c on p.PK_ParametroCurriculoDisciplina = c.FK_Parametro " &
                   "LEFT JOIN " & SQL.GetBdName(BdItem.Profissional) & ".dbo.D_DominiosParaCriteriosProfissional dp on p.FK_AreaParametroCurriculoDisciplina = dp.PK_DominiosParaCriteriosProfissional " &
                   "WHERE p.NumeroOfertaCurso = @numeroOfertaCurso AND p.AnoLectivoParametro = 0 AND p.AppItem = @appitem"

        Dim listaSqlParameters As List(Of SqlParameter) = New List(Of SqlParameter) From {
                SQL.Parameter("numeroOfertaCurso", numeroOfertaCurso),
                SQL.Parameter("appitem", CInt(AppItem.Ident))
                }

        ' The matrix filter is appended only for a positive id and is passed as a parameter. The
        ' default 0 therefore returns the whole offer.
        If idMatriz > 0 Then
            cmd &= " AND p.FK_MatrizCurricular = @idMatriz "
            listaSqlParameters.Add(SQL.Parameter("idMatriz", idMatriz))
        End If

        ' Columns are aliased to rParametroEDominio property names so that ToTypedList can fill
        ' them.
        Return SQL.Q(BdItem.EnsinoBasico, cmd, SQL.EmptyParam, listaSqlParameters.ToArray()).ToTypedList(Of rParametroEDominio)
    End Function


#End Region

#End Region

    '  Get Parametros
    Public Shared Function GetParametrosBasicoExistentes(lIdMatriz As List(Of Integer), anoLetivo As Integer) As GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplinaCollection
        ' Filters on matrix ids, year and AppItem.EnsinoBasico. These are the same values
        ' SaveBasico writes, so parameters it created in an earlier call are found here.
        Return GalmelioDal.DALENSINOBASICO.DB.Select().From(GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Schema).
            Where(GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).In(lIdMatriz).
            And(GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo).
            And(GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.EnsinoBasico).
            ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplinaCollection)()
    End Function
    ''' <summary>
    ''' Returns every secondary parameter of the year, across all courses.
    ''' </summary>
    Public Shared Function GetParametrosSecundarioExistentes(anoLetivo As Integer) As GalmelioDal.DALENSINOBASICO.ParametroSecundarioCollection
        Return New GalmelioDal.DALENSINOBASICO.ParametroSecundarioCollection().Where(GalmelioDal.DALENSINOBASICO.ParametroSecundario.Columns.AnoLectivo, anoLetivo).Load()
    End Function
    ''' <summary>
    ''' Returns the areas for one level and year. SaveDominiosEParametros matches them to copied
    ''' entries by Codigo.
    ''' </summary>
    Public Shared Function GetDominiosExistentes(idNivel As Integer, anoLetivo As Integer) As GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplinaCollection
        Return GalmelioDal.DALENSINOBASICO.DB.Select().From(GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Schema).
            Where(GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).
            And(GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(anoLetivo).
            ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplinaCollection)()
    End Function
    ''' <summary>
    ''' Reads every basic and secondary parameter of an origin course and year into one list. Basic
    ''' rows come first, then secondary rows flagged with ESecundario.
    ''' </summary>
    Public Shared Function GetAllData(anoletivo As Integer, idCursoOrigem As Integer) As List(Of rParametroEDominio)

        Dim parametros As New List(Of rParametroEDominio)

        ' The left join keeps parameters without an area. The isnull test keeps those rows and
        ' areas of the same year, and drops rows whose area belongs to another year.
        Dim cmd = "select PK_MatrizCurricular, FK_Disciplina, FK_GrupoOpcaoDisciplinar, NomeExtenso, " &
            "p.OrdemParametro, p.Parametro, " &
            "a.AbreviaturaArea, a.DescricaoArea, a.Codigo, a.OrdemArea " &
            " from C_MatrizCurricular " &
            " join C_ParametroCurriculoDisciplina p on PK_MatrizCurricular = FK_MatrizCurricular " &
            " join C_Disciplina on FK_Disciplina = PK_Disciplina " &
            " left join C_AreaParametroCurriculoDisciplina a on FK_AreaParametroCurriculoDisciplina = PK_AreaParametroCurriculoDisciplina " &
            " where AnoLectivoParametro = @anoLetivo and isnull(AnoLectivoAreaParametro, @anoLetivo) = @anoLetivo and FK_Curso = @idCursoOrigem and p.AppItem = @appitem"

        ' Only basic parameters with AppItem.EnsinoBasico are read. Their area Codigo goes into
        ' CodigoArea for matching by code on save.
        Dim data = SQL.Q(BdItem.EnsinoBasico, cmd, SQL.Parameter("anoLetivo", anoletivo), SQL.Parameter("idCursoOrigem", idCursoOrigem), SQL.Parameter("appitem", CInt(AppItem.EnsinoBasico)))
        For Each d As DataRow In data.Rows
            parametros.Add(New rParametroEDominio With {
                        .IdMatrizCurricular = d.Try("PK_MatrizCurricular", 0),
                        .IdDisciplina = d.Try("FK_Disciplina", 0),
                        .IdGrupoOpcaoDisciplinar = d.Try("FK_GrupoOpcaoDisciplinar", 0),
                        .Disciplina = d.Try("NomeExtenso"),
                        .OrdemParametro = d.Try("OrdemParametro", 0),
                        .Parametro = d.Try("Parametro"),
                        .AbreviaturaArea = d.Try("AbreviaturaArea"),
                        .DescricaoArea = d.Try("DescricaoArea"),
                        .CodigoArea = d.Try("Codigo"),
                        .OrdemArea = d.Try("OrdemArea", 0),
                        .App = AppItem.EnsinoBasico
                            })
        Next

        ' Secondary parameters are joined to the matrix through discipline, group and type instead
        ' of a matrix id. Both tables have a Codigo column, so the aliases CodigoP and CodigoA
        ' keep the parameter code and the area code apart.
        Dim dataSecundario = SQL.Q(BdItem.EnsinoBasico, "select PK_MatrizCurricular, c.FK_Disciplina, c.FK_GrupoOpcaoDisciplinar, ct.Fk_TipoDisciplina, NomeExtenso, " &
                                 "p.Codigo CodigoP, p.Parametro, " &
                                 "a.AbreviaturaArea, a.DescricaoArea, a.Codigo CodigoA, a.OrdemArea " &
                                 "from C_MatrizCurricular c " &
                                 " join C_Disciplina on c.FK_Disciplina = PK_Disciplina" &
                                 " join C_CorrespondenciaTipoDisciplinasSecundario ct on PK_MatrizCurricular = Fk_MatrizCurricular" &
                                 " join C_ParametroSecundario p on p.Fk_Disciplina = c.FK_Disciplina and p.Fk_GrupoOpcaoDisciplinar = c.FK_GrupoOpcaoDisciplinar and p.Fk_TipoDisciplina = ct.Fk_TipoDisciplina" &
                                 " left join C_AreaParametroCurriculoDisciplina a on p.Fk_AreaParametro = PK_AreaParametroCurriculoDisciplina" &
                                 " where p.AnoLectivo = @anoLetivo and isnull(AnoLectivoAreaParametro, @anoLetivo) = @anoLetivo and FK_Curso = @idCursoOrigem", SQL.Parameter("anoLetivo", anoletivo), SQL.Parameter("idCursoOrigem", idCursoOrigem))
        ' Each row also records IdTipo and CodigoParametro, which SaveSecundario matches and
        ' saves. OrdemParametro is left at its default.
        For Each d As DataRow In dataSecundario.Rows
            parametros.Add(New rParametroEDominio With {
                           .IdMatrizCurricular = d.Try("PK_MatrizCurricular", 0),
                           .IdDisciplina = d.Try("FK_Disciplina", 0),
                           .IdGrupoOpcaoDisciplinar = d.Try("FK_GrupoOpcaoDisciplinar", 0),
                           .IdTipo = d.Try("Fk_TipoDisciplina", 0),
                           .Disciplina = d.Try("NomeExtenso"),
                           .CodigoParametro = d.Try("CodigoP"),
                           .Parametro = d.Try("Parametro"),
                           .AbreviaturaArea = d.Try("AbreviaturaArea"),
                           .DescricaoArea = d.Try("DescricaoArea"),
                           .CodigoArea = d.Try("CodigoA"),
                           .OrdemArea = d.Try("OrdemArea", 0),
                           .ESecundario = True,
                           .App = AppItem.EnsinoBasico
            })
        Next
        ' Each entry has the origin matrix id, which the save methods ignore in favour of
        ' discipline and group.
        Return parametros
    End Function

    ''' <summary>
    ''' Reads the professional parameters of an offer, keeping one per discipline, group and
    ''' parameter text.
    ''' </summary>
    Public Shared Function GetAllDataProfissional(numeroOfertaCurso As Integer) As List(Of rParametroEDominio)
        Dim lMatriz As New List(Of rParametroEDominio)

        ' This runs on the Ident database and reaches the parameter table and professional domains
        ' in other databases by name. Domains come back by description and order only, with no
        ' code.
        Dim cmd = "SELECT PK_MatrizCurricular AS IdMatrizCurricular, FK_Disciplina AS IdDisciplina, FK_GrupoOpcaoDisciplinar AS IdGrupoOpcaoDisciplinar, NomeExtenso AS Disciplina, OrdemParametro, Parametro, a.Abreviatura AS AbreviaturaArea, a.Descricao AS DescricaoArea, a.Ordem AS OrdemArea " &
                "FROM C_MatrizCurricular  " &
                "JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                "JOIN " & SQL.GetBdName(BdItem.EnsinoBasico) & ".dbo.C_ParametroCurriculoDisciplina p ON C_MatrizCurricular.PK_MatrizCurricular = p.FK_MatrizCurricular " &
                "LEFT JOIN " & SQL.GetBdName(BdItem.Profissional) & ".dbo.D_DominiosParaCriteriosProfissional a ON p.FK_AreaParametroCurriculoDisciplina = a.PK_DominiosParaCriteriosProfissional " &
                "WHERE p.numeroOfertaCurso = @numeroOfertaCurso  AND p.AppItem = 1"

        ' Column aliases match rParametroEDominio properties for ToTypedList.
        Dim lParametros As List(Of rParametroEDominio) = SQL.Q(BdItem.Ident, cmd, SQL.Parameter("numeroOfertaCurso", numeroOfertaCurso)).ToTypedList(Of rParametroEDominio)

        For Each rParametro As rParametroEDominio In lParametros
            ' The first row seen for a discipline, group and text wins. The query has no ORDER BY,
            ' so which domain or order that row carries follows the database's row order.
            If lMatriz.Any(Function(x) x.IdDisciplina = rParametro.IdDisciplina AndAlso x.IdGrupoOpcaoDisciplinar = rParametro.IdGrupoOpcaoDisciplinar AndAlso x.Parametro = rParametro.Parametro) Then Continue For
            ' App is marked Ident and ESecundario false on each kept row, replacing the class
            ' default.
            rParametro.App = AppItem.Ident
            rParametro.ESecundario = False

            lMatriz.Add(rParametro)
        Next

        Return lMatriz
    End Function

    ''' <summary>
    ''' Returns the destination course's matrix rows as MatrizCurso records for lookup by discipline
    ''' and group.
    ''' </summary>
    Public Shared Function GetMatrizCurso(idCurso As Integer) As List(Of MatrizCurso)
        ' Only the three columns that MatrizCurso has are selected.
        Return BriteRix.DAL.DB.Select(
            BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular,
            BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina,
            BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).
            From(BriteRix.DAL.MatrizCurricular.Schema).
            Where(BriteRix.DAL.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).
            ExecuteTypedList(Of MatrizCurso)
    End Function

    ''' <summary>
    ''' Returns the class ids of an offer at Fk_Escola 1, ordered by Fk_Ano. SaveProfissional takes
    ''' the first three by position.
    ''' </summary>
    Public Shared Function DaIdsTurmasCurso(numeroOfertaCurso As Integer) As List(Of Integer)
        Dim lIdsTurmas = New List(Of Integer)
        ' Grouping on class, offer, school and year collapses the several curricular-offer rows of
        ' one class into a single row aliased IDTurma.
        Dim dtTurmas As DataTable = BriteRix.DAL.DB.Select(
                New SubSonic.Aggregate(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.Turma.NumeroOfertaCursoColumn, SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.OfertaCurricular.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy),
                New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_AnoColumn, SubSonic.AggregateFunction.GroupBy)).
                        From(BriteRix.DAL.Turma.Schema).
                        InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).
                        Where(BriteRix.DAL.Turma.Columns.NumeroOfertaCurso).IsEqualTo(numeroOfertaCurso).
                        And(BriteRix.DAL.OfertaCurricular.Columns.Fk_Escola).IsEqualTo(1).
                        OrderAsc(BriteRix.DAL.Turma.Columns.Fk_Ano).
                        ExecuteDataSet().Tables(0)

        ' An offer with no classes gives an empty list. The caller then passes 0 for all three
        ' class ids.
        If dtTurmas Is Nothing OrElse dtTurmas.Rows.Count <= 0 Then Return lIdsTurmas

        ' Rows keep the Fk_Ano order of the query, so list position follows year order.
        For Each dr As DataRow In dtTurmas.Rows
            lIdsTurmas.Add(dr.Try("IDTurma", 0))
        Next

        Return lIdsTurmas
    End Function
End Class
End Namespace
