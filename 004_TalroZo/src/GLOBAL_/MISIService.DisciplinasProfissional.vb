' Keeps the DisciplinaTurmaMISI records of a Profissional class in step with the class's
' curricular offer, and reports classes that still lack MISI codes or courses. The sync method
' reads the class's existing records and walks its offers that have non-zero hours. For each
' curricular matrix entry without a record, it inserts one with a code taken from the discipline
' or from the supplied DisciplinasMISI list. It then deletes and logs every record whose matrix is
' no longer offered. The other three methods only read: one returns class ids with arts-integrated
' enrolments but no live CursosArtisticos_CodigoMISI entry, and two build DTOTurmas lists for a
' school grouping and school year, sharing the same row-to-DTO step.
Imports TalroZo.DALDTOs

Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports GalmelioWS.DAO
Imports GalmelioWS.DTO
Imports System.Data
Imports SubSonic
Imports TalroZo.DALDTOs.DALDTOExtensions
Imports GalmelioWS.DAO.eVALP1DAO
Imports GalmelioWS.DTO.eVALP1DTO
Imports ServiceStack.Text
Imports ServiceStack

Imports InovarDal
Imports InovarDal.DBVIEWS
Imports InovarDal.M_MISI

Namespace GLOBAL_
    Partial Public Class MISIService

        ''' <summary>
        ''' Adds a Profissional record for each offered matrix entry of the class that has none, and
        ''' removes those whose matrix is no longer offered. Records that already exist keep their
        ''' code, flags and Igefe JSON, because only missing matrices reach the save branch. Records
        ''' of other AppItem values for the same class are never read or touched.
        ''' </summary>
        Public Sub CriaApagaRegistosTabelaDisciplinasTurmaMISI_Profissional(ByVal IDTurma As Integer, ByVal LDiscMISI As List(Of GalmelioDal.DALMISI.DisciplinasMISI), ByVal User As String)

            ' Matrix ids that already have a Profissional record for this class, read once before
            ' the loop; a matrix found here is skipped rather than rewritten.
            Dim LOFC As New Generic.List(Of Integer)
            ' Keep list of every offered matrix id, new or existing; the deletion query removes
            ' any record whose matrix is not in it.
            Dim lfk_matrizuRecriar As New List(Of Integer)

            Dim MyTurma = New BriteRix.DAL.Turma(IDTurma)
            ' An unknown class id ends the call before anything is created or deleted.
            If MyTurma.IsNew Then Exit Sub
            ' School year handed to the IGEFE lookup, four below the class year: Fk_Ano 10 gives
            ' 6, while Fk_Ano 2 gives -2 and is clamped to 0.
            Dim nanoCalculado As Integer = MyTurma.Fk_Ano - 4
            If nanoCalculado < 0 Then nanoCalculado = 0

            Dim data As DataSet = GalmelioDal.DALENSINOBASICO.DB.Select().From(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Schema).Where(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma).And(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo([Shared].AppItem.Profissional).ExecuteDataSet()
            For Each myRow As DataRow In data.Tables(0).Rows
                LOFC.Add(myRow("FK_MatrizCurricular"))
            Next
            ' Only offers with CargaHoraria different from zero count. A matrix offered with zero
            ' hours never enters the keep list, so an existing record for it is deleted below.
            Dim dataCursos As DataSet = BriteRix.DAL.DB.Select(BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular, _
                                                                            BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                                                            BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, _
                                                                            BriteRix.DAL.Disciplina.Columns.Cod_Misi, _
                                                                            BriteRix.DAL.Disciplina.Columns.NomeExtenso) _
                                                                        .From(BriteRix.DAL.Tables.OfertaCurricular) _
                                                                        .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                        .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                                                        .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                                                                        .Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(BriteRix.DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName).IsNotEqualTo(0) _
                                                                        .ExecuteDataSet()
            For Each myRow As DataRow In dataCursos.Tables(0).Rows
                Dim fk_matriz As Integer = DataRows.Try(myRow, BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                Dim fk_grupoop As Integer = DataRows.Try(myRow, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim Fk_Disci As Integer = DataRows.Try(myRow, BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, 0)
                Dim nvc_NomeExtenso As String = DataRows.Try(myRow, BriteRix.DAL.Disciplina.Columns.NomeExtenso)

                ' Added before the existence check so that matrices which already have a record
                ' are kept by the deletion step as well.
                lfk_matrizuRecriar.Add(fk_matriz)

                ' Stays empty; every new record is saved with an empty ParametroDisciplinaMISI.
                Dim parametrosdisciplinasmisi As String = ""
                If Not LOFC.Contains(fk_matriz) Then
                    'GRAVA OS ITEMS NO CASO DE NÃO EXISTIREM
                    Dim cod = DataRows.Try(myRow, "Cod_Misi", 0)
                    Dim podemexercodmisi As Boolean = True
                    Dim mustCalcularMISI As Boolean = False
                    Dim igefe As String = ""

                    'Vê se existe no MISI
                    Dim discmisi = LDiscMISI.Find(Function(f) f.NomeExtenso = nvc_NomeExtenso)
                    If discmisi IsNot Nothing Then
                        cod = discmisi.CodDisc
                        podemexercodmisi = False
                    End If
                    ' With code 0 no IGEFE lookup happens and Igefe is saved as an empty string.
                    If cod <> 0 Then
                        Dim objDiscIGEFE = IgefeLIB.Services.DisciplinasManager.GetDisciplina(cod, nanoCalculado, [Shared].AppItem.Profissional)
                        If objDiscIGEFE IsNot Nothing Then
                            ' The IGEFE discipline is stored as ServiceStack JSON text in the
                            ' Igefe column.
                            igefe = objDiscIGEFE.ToJson
                        End If
                    End If

                    ' LOFC is not updated after a save. If the offer query returns the same matrix
                    ' twice (several offers on one matrix), the second pass finds the record saved
                    ' by the first and overwrites it instead of inserting a duplicate.
                    Dim old = GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.Tables.DisciplinaTurmaMISI).Where(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular).IsEqualTo(fk_matriz).And(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma).And(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo([Shared].AppItem.Profissional) _
                                     .ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISICollection).FirstOrDefault()
                    ' Instance built from key 0; it is used only when no matching record exists.
                    Dim dtM = New GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI(0)
                    If old IsNot Nothing Then
                        dtM = old
                    End If
                    dtM.Fk_Turma = IDTurma
                    dtM.Fk_MatrizCurricular = fk_matriz
                    dtM.CodigoMISI = cod
                    dtM.PodeMexerCodMISI = podemexercodmisi
                    dtM.ParametroDisciplinaMISI = parametrosdisciplinasmisi
                    dtM.ExportarParaMISI = True
                    dtM.Igefe = igefe
                    dtM.AppItem = [Shared].AppItem.Profissional
                    ' Save receives at most the first 50 characters of User; a shorter name passes
                    ' unchanged.
                    dtM.Save(Left(User, 50))
                End If
            Next
            ' A class with no offer left gets 0 on the keep list, so the NOT IN list below is never
            ' empty and the class's records are still removed.
            If lfk_matrizuRecriar.Count = 0 Then lfk_matrizuRecriar.Add(0)

            'retira as disciplinas que já não devem estar na turma de profissional
            Dim data1 As DataSet = GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Schema).Where(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma).And(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular).NotIn(lfk_matrizuRecriar).And(GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo([Shared].AppItem.Profissional).ExecuteDataSet()
            Dim log As New EnsinoBasico.LogService("CriaApagaRegistosTabelaDisciplinasTurmaMISIProf@MISIService", "")
            For Each myRow As DataRow In data1.Tables(0).Rows
                ' Deletes by primary key. The log entry is built afterwards from the row already
                ' loaded in data1, so its field values remain available after the delete.
                GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Delete(CInt(myRow("Pk_DisciplinaTurmaMISI")))
                log.SetLog("68044741-303e-4790-9c8c-a679ea4b8c0f", "pk:" & DataRows.Try(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI, 0) _
                                & " / fk_turma:" & DataRows.Try(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_Turma, 0) _
                                & " / codigomisi:" & DataRows.Try(Of Boolean)(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.CodigoMISI, False) _
                                & " / podemexercodmisi:" & DataRows.Try(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.PodeMexerCodMISI, 0) _
                                & " / parametrodisciplinasmisi:" & DataRows.Try(Of String)(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI, "") _
                                & " / fk_matrizcurricular:" & DataRows.Try(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular, 0) _
                                & " / exportarparamisi:" & DataRows.Try(Of Boolean)(myRow, GalmelioDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI, False), Nothing, "")
            Next

        End Sub

        ''' <summary>
        ''' Returns those ids from lId that have at least one arts-integrated enrolment and no
        ''' matching entry in CursosArtisticos_CodigoMISI that is not marked deleted.
        ''' </summary>
        Public Function VerificaSeTemAlunosEnsinoArtisticoIntegradoESemCurso(ByVal lId As List(Of Integer)) As List(Of Integer)
            ' An empty input returns at once, before any query or IN list is built.
            If lId.Count = 0 Then Return New List(Of Integer)
            ' EnsinoArtisticoIntegrado null counts as 0, so only enrolments explicitly set to 1
            ' qualify. The -1 leads the IN list, and the ids from lId.ToCsv follow it.
            Dim dt = Q([Shared].BdItem.Enb, "Select " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " from " & DALENSINOBASICO.Tables.Matricula & " where isnull(" & DALENSINOBASICO.Matricula.Columns.EnsinoArtisticoIntegrado & ", 0) = 1 and " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " in (-1," & lId.ToCsv & ")")
            ' No class has an arts-integrated enrolment, so no course lookup is needed.
            If dt.Rows.Count = 0 Then Return New List(Of Integer)

            ' One entry per class, even when the class has several qualifying enrolments.
            Dim dtIdsTurmas = dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Turma)
            ' Loads every course row for those classes in one query. Deleted rows are filtered in
            ' memory below.
            Dim lcursos = New DALMISI.CursosArtisticos_CodigoMISICollection().Where(GalmelioDal.DALMISI.CursosArtisticos_CodigoMISI.Columns.Fk_Turma, Comparison.In, dtIdsTurmas).Load().GetList
            Dim l As New List(Of Integer)

            For Each idt In dtIdsTurmas
                ' A class counts as covered only by a row with no DeletedOn. Example: classes 5
                ' and 8 both have arts enrolments; 5 has a row with DeletedOn empty and 8 has only
                ' a deleted row, so the result is [8].
                Dim curso = lcursos.Find(Function(f) f.Fk_Turma = idt AndAlso Not f.DeletedOnHasValue)
                If Not curso Is Nothing Then
                Else
                    l.Add(idt)
                End If
            Next

            Return l

        End Function

        ''' <summary>
        ''' Lists classes of the school year, in the schools grouped under IDEscola, whose exported
        ''' AppItem 2 subject records have code 0 or a code not tied to any level. Only class years
        ''' strictly above idAnoMax qualify; with the default of 4 that means year 5 and up.
        ''' </summary>
        Public Function DaListaTurmasSemCodigosDisciplinaMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, _
                                                            Optional ByVal idAnoMax As Integer = 4) _
                                                            As List(Of DTOTurmas)


            Dim lista As New List(Of DTOTurmas)

            Dim dsEscolas As New DataSet
            Dim Dt As DataTable

            Dim IDEscolas As New List(Of Integer)
            Dim ListaAnosEscolares As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)

            Dim util = New UtilService()

            'Os IDS  das escolas
            dsEscolas = GalmelioDal.DALIDENT.DB.Select.From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
            '*************************************************************************************************************************'
            For Each myRow As DataRow In dsEscolas.Tables(0).Rows
                ' Grouping ids; classes are matched on Fk_Escola against these values, not against
                ' IDEscola itself.
                IDEscolas.Add(myRow("PK_EscolaAgrupamento"))
            Next
            ' With no grouping found, 0 keeps the IN list non-empty, so the queries return no rows
            ' instead of building an empty IN.
            If IDEscolas.Count = 0 Then IDEscolas.Add(0)
            '*************************************************************************************************************************'
            Dt = GalmelioDal.DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), _
                           New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "FK_Ano", AggregateFunction.GroupBy), _
                           New Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "FK_Escola", AggregateFunction.GroupBy), _
                           New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy), _
                           New Aggregate(DALENSINOBASICO.Turma.Fk_GestorColumn, "Fk_Gestor", AggregateFunction.GroupBy), _
                           New Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy) _
                           ).From(DALENSINOBASICO.Turma.Schema) _
                            .InnerJoin(DALENSINOBASICO.DisciplinaTurmaMISI.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                            .Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(IDEscolas) _
                            .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsGreaterThan(idAnoMax) _
                            .And(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.CodigoMISI).IsEqualTo(0) _
                            .And(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsNotEqualTo(0) _
                            .And(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(2) _
                            .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao) _
                            .ExecuteDataSet().Tables(0)

            ' Codes whose every level column equals the empty string, meaning codes not assigned
            ' to any teaching level. A NULL in any of these columns fails the equality, so such a
            ' row is not selected.
            Dim CodigosDisciplinasMISI = GalmelioDal.DALMISI.DB.Select(GalmelioDal.DALMISI.DisciplinasMISI.Columns.CodDisc).From(GalmelioDal.DALMISI.DisciplinasMISI.Schema) _
                   .Where(GalmelioDal.DALMISI.DisciplinasMISI.Columns.PreEscolar).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasReg1C).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasReg2C).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasReg3C).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasRec1C).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasRec2C).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasRec3C).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Regular_CursosGeral).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Regular_CursosCH).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Regular_CursosTecnologicos).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Regular_Artistico).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_PlanosProprios).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Profissional).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Recorrente_CursosCH).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Recorrente_CursosTecnologicos).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Recorrente_Artistico).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Cef).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Efa).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Artistico_Musica).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Artistico_Danca).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Cet).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.BasVocacional).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Artistico_ArtesVisuaisEAudioVisuais).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Artistico_Musica).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Artistico_Danca).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Recorrente_ArtesVisuaisEAudioVisuais).IsEqualTo("") _
                   .And(GalmelioDal.DALMISI.DisciplinasMISI.Columns.Sec_Vocacional).IsEqualTo("") _
                   .ExecuteDataSet().Tables(0)

            ' Distinct codes, used as the IN list of the second class query.
            Dim CodigosDisciplinasMISI_Norm = CodigosDisciplinasMISI.Distinct(GalmelioDal.DALMISI.DisciplinasMISI.Columns.CodDisc)

            ' Appends classes whose exported records carry one of those unassigned codes. Each
            ' query is ordered by year and designation on its own; the appended rows follow the
            ' first set, so the combined table is not sorted across both.
            Dt.Merge(GalmelioDal.DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), _
                         New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "FK_Ano", AggregateFunction.GroupBy), _
                         New Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "FK_Escola", AggregateFunction.GroupBy), _
                         New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy), _
                         New Aggregate(DALENSINOBASICO.Turma.Fk_GestorColumn, "Fk_Gestor", AggregateFunction.GroupBy), _
                         New Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy) _
                         ).From(DALENSINOBASICO.Turma.Schema) _
                          .InnerJoin(DALENSINOBASICO.DisciplinaTurmaMISI.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                          .Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(IDEscolas) _
                          .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                          .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsGreaterThan(idAnoMax) _
                          .And(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.CodigoMISI).In(CodigosDisciplinasMISI_Norm) _
                          .And(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsNotEqualTo(0) _
                          .And(DALENSINOBASICO.DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(2) _
                          .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao) _
                          .ExecuteDataSet().Tables(0))

            ' Year names for all distinct class years are fetched in one call before the loop.
            ListaAnosEscolares = util.DaListaNomeAnoEscolar(Dt.Distinct(DALENSINOBASICO.Turma.Columns.Fk_Ano))

            For Each myRow As DataRow In Dt.Rows
                Dim objEscola As New DALIDENT.EscolasAgrupamento(CInt(myRow("FK_Escola")))

                Dim IDR As Integer
                ' The dictionary indexer throws KeyNotFoundException if a class year has no entry
                ' in ListaAnosEscolares.
                Dim ANOESC As DALIDENT.NomeAnoEscolar = ListaAnosEscolares(myRow(DALENSINOBASICO.Turma.Columns.Fk_Ano))
                Dim anoreferenciaTemp As Integer = 0
                Dim Designacao As String = ANOESC.NomeAbreviadoParaTurma


                ' IDR is never assigned and so passes 0, like anoreferenciaTemp. Fk_Gestor goes
                ' through util.TryGetValue with 0 as its fallback. The school name comes from one
                ' EscolasAgrupamento load per row.
                lista.Add(New DTOTurmas(myRow("PK_Turma"), myRow("FK_Ano"), myRow("FK_Escola"), _
                      myRow("Designacao"), ANOESC.Designacao, Designacao, objEscola.NomeEscola, _
                                     True, 0, "", anoreferenciaTemp, IDR, util.TryGetValue(Of Integer)(myRow("Fk_Gestor"), 0), "", "", AnoLectivo))

            Next
            Return lista
        End Function

        ''' <summary>
        ''' Lists classes in the given year, in any school grouped under IDEscola, that have an
        ''' enrolled offer without a statistics code.
        ''' </summary>
        Public Function DaListaTurmasSemDisciplinaMISIParaExportacao(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of DALDTOs.DTOTurmas)
            Dim lista As New List(Of DALDTOs.DTOTurmas)

            Dim IDEscolas As New List(Of Integer)
            Dim ListaAnosEscolares As Dictionary(Of Integer, GalmelioDal.DALIDENT.NomeAnoEscolar)

            Dim util = New UtilService()

            ' Distinct classes that have at least one enrolment line, reached through offer turn
            ' and curricular offer. The left join to DisciplinaTurmaMISI makes CodigoMISI null
            ' when the class has no record for that matrix, so both missing records and records
            ' with code 0 qualify. The school filter resolves the grouping in the Ident database,
            ' whose name comes from SQL.GetBdName. Unlike the previous list, no year floor, export
            ' flag or AppItem filter applies here.
            Dim dt As DataTable = Q([Shared].BdItem.Enb, "SELECT DISTINCT PK_Turma, FK_Escola, Designacao, FK_Ano, FK_Gestor " &
                                                             "FROM M_Matricula " &
                                                             "INNER JOIN [dbo].[M_LinhaMatricula] ON [dbo].[M_Matricula].[PK_Matricula] = [dbo].[M_LinhaMatricula].[FK_Matricula] " &
                                                             "INNER JOIN [dbo].[M_OfertaTurno] ON [dbo].[M_LinhaMatricula].[FK_OfertaTurno] = [dbo].[M_OfertaTurno].[PK_OfertaTurno] " &
                                                             "INNER JOIN [dbo].[M_OfertaCurricular] ON [dbo].[M_OfertaTurno].[FK_OfertaCurricular] = [dbo].[M_OfertaCurricular].[PK_OfertaCurricular] " &
                                                             "INNER JOIN [dbo].[M_Turma] ON [dbo].[M_OfertaCurricular].[FK_Turma] = [dbo].[M_Turma].[PK_Turma] " &
                                                             "left Join D_DisciplinaTurmaMISI ON [dbo].[M_OfertaCurricular].[FK_MatrizCurricular] = [dbo].[D_DisciplinaTurmaMISI].[FK_MatrizCurricular] and PK_Turma = [dbo].[D_DisciplinaTurmaMISI].[FK_Turma] " &
                                                            " Where AnoLectivo = @AnoLectivo and (CodigoMISI = 0 or CodigoMISI is null)" &
                                                            " and [dbo].[M_Turma].[FK_Escola] in (select PK_EscolaAgrupamento from " & SQL.GetBdName([Shared].BdItem.Ident) & ".dbo.D_EscolasAgrupamento where FK_Escola = @IdEscola)",
                                                            SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo), SQL.Parameter(Of Integer)("IdEscola", IDEscola))

            ' Year names for all distinct class years are fetched in one call, as in the previous
            ' list.
            ListaAnosEscolares = util.DaListaNomeAnoEscolar(dt.Distinct(DALENSINOBASICO.Turma.Columns.Fk_Ano))
            For Each myRow As DataRow In dt.Rows
                Dim objEscola As New GalmelioDal.DALIDENT.EscolasAgrupamento(CInt(myRow("FK_Escola")))

                Dim IDR As Integer
                ' The dictionary indexer throws KeyNotFoundException if a class year has no entry
                ' in ListaAnosEscolares.
                Dim ANOESC As DALIDENT.NomeAnoEscolar = ListaAnosEscolares(myRow(DALENSINOBASICO.Turma.Columns.Fk_Ano))
                Dim anoreferenciaTemp As Integer = 0
                Dim Designacao As String = ANOESC.NomeAbreviadoParaTurma


                ' Same DTO construction as the previous list: IDR and anoreferenciaTemp pass 0,
                ' Fk_Gestor falls back to 0, and the school name comes from a per-row load.
                lista.Add(New DTOTurmas(myRow("PK_Turma"), myRow("FK_Ano"), myRow("FK_Escola"), _
                      myRow("Designacao"), ANOESC.Designacao, Designacao, objEscola.NomeEscola, _
                      True, 0, "", anoreferenciaTemp, IDR, util.TryGetValue(Of Integer)(myRow("Fk_Gestor"), 0), "", "", AnoLectivo))

            Next

            Return lista
        End Function

    End Class
End Namespace
