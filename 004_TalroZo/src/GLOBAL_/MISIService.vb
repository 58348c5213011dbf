' Keeps each class's MISI subject records (D_DisciplinaTurmaMISI rows) in step with the class's
' curricular offer. VerificaDisciplinasTurmaMISI gathers the school's groupings and the year's
' classes. It compares each class's offered matrices with those already recorded, which
' DaMatrizesComLinhaPorTurma supplies. It then hands classes that need building or refreshing to
' CriaApagaRegistosTabelaDisciplinasTurmaMISI. That method adds a record with a MISI code and
' parameter for each newly offered matrix, and deletes and logs records whose matrix has left the
' offer. Verification runs are serialised by a shared lock object.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports RestSharp
Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections.Dictionaries
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data


Namespace GLOBAL_
Partial Public Class MISIService


    ''' <summary>
    ''' Shared by every instance, so only one verification runs at a time in the process, whatever
    ''' the school; a second caller blocks until the first finishes.
    ''' </summary>
    Private Shared _semaforoVerificaDisciplinasMISI As New Object

    ''' <summary>
    ''' Runs the MISI subject-record check for every class of the given school year in the school's
    ''' groupings. Classes with no MilaLia record get records created. Classes that have records
    ''' are refreshed only when their current curricular offer shares at least one matrix with those
    ''' records. With VerificaProfissional, vocational classes that have no record yet are also
    ''' created.
    ''' </summary>
    Public Sub VerificaDisciplinasTurmaMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal User As String, ByVal VerificaProfissional As Boolean)
        ' The record methods called below run inside the lock too, so two verification runs cannot
        ' interleave their inserts and deletes.
        SyncLock _semaforoVerificaDisciplinasMISI

            Dim ListaIdEscolaAgrupamento As New List(Of Integer)
            Dim ListaTurmas As New List(Of Integer)
            Dim ListaTurmasUpdate As New List(Of Integer)
            ' Loaded once and passed to every record call, where it is searched by upper-cased
            ' subject name.
            Dim LDiscMISI = DaListaDisciplinasMISI_Collection().Load.GetList

            ' The PK_EscolaAgrupamento values collected from these rows become the school ids that
            ' filter every class query below.
            Dim dsEscolasAgrupamento = DALIDENT.DB.Select() _
            .From(EscolasAgrupamento.Schema) _
            .Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).
            ExecuteDataSet
            For Each dr As DataRow In dsEscolasAgrupamento.Tables(0).Rows
                ListaIdEscolaAgrupamento.Add(dr("PK_EscolaAgrupamento"))
            Next

            ' One row per class and matrix pair in the year's curricular offer; a class with
            ' several matrices appears once for each.
            Dim dsTurmas = DALENSINOBASICO.DB.Select(OfertaCurricular.Columns.Fk_Turma, MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(OfertaCurricular.Schema) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            Where(Turma.Columns.Fk_Escola).In(ListaIdEscolaAgrupamento).
            And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet()

            ' All classes of the year, including those with no offer at all, which the offer join
            ' above would leave out.
            Dim dsTurmas2 = DALENSINOBASICO.DB.Select() _
            .From(Turma.Schema) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
            And(Turma.Columns.Fk_Escola).In(ListaIdEscolaAgrupamento).ExecuteDataSet

            For Each dr As DataRow In dsTurmas2.Tables(0).Rows
                ListaTurmas.Add(dr("PK_Turma"))
            Next

            ' Classes with records under AppItem.MilaLia and the matrices recorded for each; the
            ' decision in the loop below rests on this map.
            Dim dicMatrizesPorTurma = Me.DaMatrizesComLinhaPorTurma(IDEscola, AnoLectivo)

            ' Groups offer rows by class, e.g. rows (7,101), (7,102) and (8,101) give 7 →
            ' [101,102] and 8 → [101].
            Dim dicoMatrizComPlanoCurricularPorTurma As New Dictionary(Of Integer, List(Of Integer))
            For Each row As DataRow In dsTurmas.Tables(0).Rows
                Dim idTurma As Integer = row("FK_Turma")
                Dim listaMat As List(Of Integer) = Nothing
                If (Not dicoMatrizComPlanoCurricularPorTurma.TryGetValue(idTurma, listaMat)) Then
                    listaMat = New List(Of Integer)
                    dicoMatrizComPlanoCurricularPorTurma.Add(idTurma, listaMat)
                End If
                listaMat.Add(row("PK_MatrizCurricular"))
            Next


            'sempre 1 ano lectivo
            'Verificar turmas que têm matriz curricular e nao têm registos na tabela de disciplinas missi
            For lin As Integer = 0 To ListaTurmas.Count - 1
                Dim idTurma = ListaTurmas(lin)

                Dim listaMat As HashSet(Of Integer) = Nothing
                ' A class missing from the recorded-matrix map has no MilaLia record at all, so
                ' its records are built from scratch.
                If (Not dicMatrizesPorTurma.TryGetValue(idTurma, listaMat)) Then 'por causa do 3 periodos
                    Me.CriaApagaRegistosTabelaDisciplinasTurmaMISI(idTurma, LDiscMISI, User)
                Else
                    'dar update das disciplinas da turma
                    Dim listaMatPlano As List(Of Integer) = Nothing

                    ' A class with records is queued only if at least one offered matrix is
                    ' already recorded. Recorded {101} with offer [101,102] is queued. Recorded
                    ' {0}, meaning only null-matrix records, with offer [101] is not, and neither
                    ' is a class with records but no offer.
                    If (dicoMatrizComPlanoCurricularPorTurma.TryGetValue(idTurma, listaMatPlano) AndAlso
                        listaMatPlano.Exists(Function(x) listaMat.Contains(x))) Then
                        ' Keeps each class in the refresh list once, so it is processed a single
                        ' time.
                        If Not ListaTurmasUpdate.Contains(idTurma) Then
                            ListaTurmasUpdate.Add(idTurma)
                        End If
                    End If


                End If
            Next


            'Verificar turmas que não têm matriz curricular e têm registos na tabela de disciplinas missi
            For lin As Integer = 0 To ListaTurmasUpdate.Count - 1
                ' Refresh uses the same method as creation: it adds records for offered matrices
                ' that have none and deletes records whose matrix is no longer offered, leaving
                ' existing matching records as they are.
                Me.CriaApagaRegistosTabelaDisciplinasTurmaMISI(ListaTurmasUpdate(lin), LDiscMISI, User)

            Next

            ' Vocational pass: classes come from the BriteRix.DAL data layer, filtered by
            ' Fk_EscolaAgrupamento rather than Fk_Escola, and are checked against records under
            ' AppItem.MilaLiaProfissional.
            If VerificaProfissional Then
                'verificar turmas do profissional missi
                ListaTurmas.Clear()
                ListaTurmasUpdate.Clear()
                Dim listaTurmasMISI As New HashSet(Of Integer)
                ' Distinct non-null class ids holding vocational records; the query has no school
                ' or year filter, and only membership is tested below.
                For Each dr As DataRow In SQL.Q(BdItem.Inovar, "select distinct FK_Turma from D_DisciplinaTurmaMISI where AppItem = @AppItem and FK_Turma is not null",
                                         SQL.Parameter("AppItem", CInt(AppItem.MilaLiaProfissional))).Rows
                    listaTurmasMISI.Add(dr("FK_Turma"))
                Next

                ' Reuses dsTurmas2; its earlier contents are no longer needed after the first
                ' pass.
                dsTurmas2 = BriteRix.DAL.DB.Select() _
                .From(BriteRix.DAL.Turma.Schema) _
                .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                And(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento).In(ListaIdEscolaAgrupamento).ExecuteDataSet

                For Each dr As DataRow In dsTurmas2.Tables(0).Rows
                    ListaTurmas.Add(dr("PK_Turma"))
                Next
                For lin As Integer = 0 To ListaTurmas.Count - 1
                    Dim idTurma = ListaTurmas(lin)
                    ' Only classes with no vocational record at all are sent; classes that already
                    ' have one are neither refreshed nor pruned here.
                    If Not listaTurmasMISI.Contains(idTurma) Then
                        Me.CriaApagaRegistosTabelaDisciplinasTurmaMISI_Profissional(idTurma, LDiscMISI, User)

                    End If
                Next

            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Maps each class to the set of matrix ids already recorded for MilaLia. A class with no
    ''' record is absent from the result. A record with a null matrix counts as 0, so its class
    ''' still gets an entry.
    ''' </summary>
    Private Function DaMatrizesComLinhaPorTurma(ByVal idEscola As Integer, ByVal anoLectivo As Integer) As Dictionary(Of Integer, HashSet(Of Integer))


        ' Records are joined to classes to filter by year and by the school's groupings. The
        ' groupings subquery reaches the Ident database by name from SQL.GetBdName, so only that
        ' name is concatenated into the text; app item, year and school go in as parameters.
        Dim query = "select dtm.FK_Turma, isnull(dtm.FK_MatrizCurricular, 0) as FK_MatrizCurricular from D_DisciplinaTurmaMISI dtm" &
            " join M_Turma t on t.PK_Turma = dtm.FK_Turma" &
            " where dtm.AppItem = @AppItem and t.AnoLectivo = @AnoLectivo and t.FK_Escola in (" &
            "select PK_EscolaAgrupamento from " & SQL.GetBdName(BdItem.Ident) & ".dbo.D_EscolasAgrupamento where FK_Escola = @IdEscola)"


        Dim dicoTurmaMatriz As New Dictionary(Of Integer, HashSet(Of Integer))

        ' AppItem.MilaLia is converted with CInt so the parameter is sent as an integer.
        For Each dr As DataRow In SQL.Q(BdItem.Inovar, query, SQL.Parameter("AppItem", CInt(AppItem.MilaLia)),
                             {SQL.Parameter("AnoLectivo", anoLectivo), SQL.Parameter("IdEscola", idEscola)}).Rows

            Dim idTurma As Integer = dr("FK_Turma")
            Dim listaMat As HashSet(Of Integer) = Nothing
            If (Not dicoTurmaMatriz.TryGetValue(idTurma, listaMat)) Then
                listaMat = New HashSet(Of Integer)
                dicoTurmaMatriz.Add(idTurma, listaMat)
            End If

            ' A HashSet collapses duplicate records for the same matrix, so each matrix id appears
            ' once per class.
            listaMat.Add(CInt(dr("FK_MatrizCurricular")))
        Next
        Return dicoTurmaMatriz
    End Function

    ''' <summary>
    ''' For one class, adds a MilaLia record for each offered matrix that has none and removes
    ''' records whose matrix is no longer offered. Records that already exist for an offered matrix
    ''' keep their code, flags and parameter. An unknown class id leaves everything unchanged.
    ''' </summary>
    Public Sub CriaApagaRegistosTabelaDisciplinasTurmaMISI(ByVal IDTurma As Integer, ByVal LDiscMISI As List(Of DALMISI.DisciplinasMISI), ByVal User As String)
        Dim ListaUpdateMatizCurricular As New List(Of Integer)
        Dim ListaMatriz As New List(Of Integer)
        Dim Obj As New Turma(IDTurma)
        ' A new Turma here means the id matched no class, so the method returns before writing or
        ' deleting anything.
        If Obj.IsNew Then
            Exit Sub
        End If
        ' Keyed by subject id, collecting the arts-course MISI settings from four helper sources;
        ' an entry here overrides whatever code the branches below choose.
        Dim TudoDic As New Dictionary(Of Integer, CursoArtisticoHelper.ConfDiscMisi)

        TudoDic.Merge(CursoArtisticoHelper.DaInstrumentoMISI(), True)
        TudoDic.Merge(CursoArtisticoHelper.DaInstrumentoTeclaMISI(), True)
        TudoDic.Merge(CursoArtisticoHelper.DaClassesdeConjunto(), True)
        TudoDic.Merge(CursoArtisticoHelper.DaTecnicasDeDanca(), True)


        Dim dsDisciplinasTurma = DALENSINOBASICO.DB.Select() _
                        .From(DisciplinaTurmaMISI.Schema) _
                        .Where(DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma).
                        And(DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(AppItem.MilaLia).ExecuteDataSet

        ' Matrices already recorded for this class, with 0 as the fallback, so null-matrix records
        ' land on the list as 0.
        For Each dr As DataRow In dsDisciplinasTurma.Tables(0).Rows
            ListaUpdateMatizCurricular.Add(dr.Try("FK_MatrizCurricular", 0))
        Next
        ' Grouping by all four columns makes the result distinct, so each offered matrix yields
        ' one row even if the join repeats it.
        Dim dsDisciplinas = DALENSINOBASICO.DB.Select(New Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "PK_Matriz", AggregateFunction.GroupBy), New Aggregate(Disciplina.Pk_DisciplinaColumn, "PK_Disciplina", AggregateFunction.GroupBy), New Aggregate(Disciplina.NomeExtensoColumn, "Nome", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy)) _
           .From(Disciplina.Schema) _
           .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
           .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
           .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).
           ExecuteDataSet

        For Each dr As DataRow In dsDisciplinas.Tables(0).Rows
            Dim idDisciplina As Integer = dr.Try("PK_Disciplina", 0)
            ' Every offered matrix goes on the keep list, recorded or not, which protects it from
            ' the delete at the end.
            ListaMatriz.Add(dr("PK_Matriz"))

            Dim DiscParam As String = ""
            ' Only matrices with no record get one; the branches below choose its code,
            ' editability flag and parameter.
            If Not ListaUpdateMatizCurricular.Contains(dr("PK_Matriz")) Then
                Dim TalvezCodDisc As Integer = 0
                Dim PodeMexerCodMisi As Boolean = True
                Dim ExportarParaMISI As Boolean = False

                ' This flag only picks the branch for subjects 13 to 16; the saved record always
                ' gets ExportarParaMISI = True.
                If ((idDisciplina >= 13) AndAlso
                     (idDisciplina <= 16)) Then
                    ExportarParaMISI = True
                Else
                    ExportarParaMISI = False
                End If

                ' Above year 10 the code depends on the option group as well as the subject.
                ' Groups 22 and 25 share one code set, 24 and 26 a second, and 43 a third. For
                ' example, subject 14 in group 24 gives 22219, not editable. Any other group
                ' leaves 0 and editable.
                If Obj.Fk_Ano > 10 And ExportarParaMISI = True Then
                    Select Case CInt(dr("IDGrupoOpcaoDisciplinar"))
                        Case 22
                            Select Case idDisciplina
                                Case 13
                                    TalvezCodDisc = 22216
                                Case 14
                                    TalvezCodDisc = 22215
                                Case 15
                                    TalvezCodDisc = 22213
                                Case 16
                                    TalvezCodDisc = 22214
                            End Select
                            PodeMexerCodMisi = False
                        Case 24
                            Select Case idDisciplina
                                Case 13
                                    TalvezCodDisc = 22220
                                Case 14
                                    TalvezCodDisc = 22219
                                Case 15
                                    TalvezCodDisc = 22217
                                Case 16
                                    TalvezCodDisc = 22218
                            End Select
                            PodeMexerCodMisi = False
                        Case 25
                            Select Case idDisciplina
                                Case 13
                                    TalvezCodDisc = 22216
                                Case 14
                                    TalvezCodDisc = 22215
                                Case 15
                                    TalvezCodDisc = 22213
                                Case 16
                                    TalvezCodDisc = 22214
                            End Select
                            PodeMexerCodMisi = False
                        Case 26
                            Select Case idDisciplina
                                Case 13
                                    TalvezCodDisc = 22220
                                Case 14
                                    TalvezCodDisc = 22219
                                Case 15
                                    TalvezCodDisc = 22217
                                Case 16
                                    TalvezCodDisc = 22218
                            End Select
                            PodeMexerCodMisi = False
                        Case 43
                            Select Case idDisciplina
                                Case 13
                                    TalvezCodDisc = 22224
                                Case 14
                                    TalvezCodDisc = 22223
                                Case 15
                                    TalvezCodDisc = 22221
                                Case 16
                                    TalvezCodDisc = 22222
                            End Select
                            PodeMexerCodMisi = False
                        Case Else
                            TalvezCodDisc = 0
                            PodeMexerCodMisi = True
                    End Select
                ElseIf (Obj.Fk_Ano = 9 Or Obj.Fk_Ano = 10) AndAlso ExportarParaMISI Then
                    Select Case idDisciplina
                        Case 13
                            TalvezCodDisc = 22216
                        Case 14
                            TalvezCodDisc = 22215
                        Case 15
                            TalvezCodDisc = 22213
                        Case 16
                            TalvezCodDisc = 22214
                    End Select
                Else

                    ' Every other case, including subjects 13 to 16 in years below 9, first takes
                    ' the code of the MISI subject whose NomeDisc equals the upper-cased name
                    ' exactly.
                    Dim DisciplinasMISI As DALMISI.DisciplinasMISI = Nothing
                    Dim NomeDisciplina As String = CStr(dr("Nome"))
                    DisciplinasMISI = LDiscMISI.Find(Function(x) x.NomeDisc = UCase(NomeDisciplina))

                    If Not DisciplinasMISI Is Nothing Then
                        TalvezCodDisc = DisciplinasMISI.CodDisc
                        PodeMexerCodMisi = False
                    End If

                    ' Named subjects override the list match. For example, "Francês" becomes
                    ' 99915, stays editable and keeps its original-case name as the parameter.
                    Select Case UCase(NomeDisciplina)
                        Case "FRANCÊS", "ALEMÃO", "ESPANHOL"
                            TalvezCodDisc = 99915
                            PodeMexerCodMisi = True
                            DiscParam = NomeDisciplina
                        Case "EXPRESSÃO FÍSICO-MOTORAS"
                            TalvezCodDisc = 21232
                            PodeMexerCodMisi = False
                        Case "HISTÓRIA DA GEOGRAFIA PORTUGUESA", "HISTORIA E GEOGRAFIA DE PORTUGAL"
                            TalvezCodDisc = 22505
                            PodeMexerCodMisi = False
                        Case "INTRODUÇÃO ÀS TECNOLOGIAS DA INFORMAÇÃO E COMUNICAÇÃO"
                            TalvezCodDisc = 48001
                            PodeMexerCodMisi = False
                        Case "RELIGIÃO MORAL CATÓLICA"
                            TalvezCodDisc = 22101
                            PodeMexerCodMisi = False
                        Case "TECNOLOGIAS DE INFORMAÇÃO E COMUNICAÇÃO"
                            TalvezCodDisc = 48002
                            PodeMexerCodMisi = False

                    End Select
                End If

                ' Arts-course settings take precedence over every branch above, including the year
                ' and option-group tables, and also replace the parameter.
                If TudoDic.ContainsKey(idDisciplina) Then

                    With TudoDic(idDisciplina)
                        TalvezCodDisc = .CODMISI
                        DiscParam = .Parametro
                        PodeMexerCodMisi = False
                    End With


                End If

                ' Looks for an existing record for this class, matrix and app item, so a match is
                ' updated rather than duplicated; without one, a new record with id 0 is saved.
                Dim DiscTurma = DALENSINOBASICO.DB.Select() _
                                .From(Tables.DisciplinaTurmaMISI) _
                                .Where(DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular).IsEqualTo(CInt(dr("PK_Matriz"))) _
                                .And(DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                .And(DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(AppItem.MilaLia) _
                                .ExecuteAsCollection(Of DisciplinaTurmaMISICollection).FirstOrDefault

                Dim ObjTurma As New DisciplinaTurmaMISI(0)
                If Not DiscTurma Is Nothing Then
                    ObjTurma = DiscTurma
                End If
                ObjTurma.Fk_Turma = IDTurma
                ObjTurma.Fk_MatrizCurricular = dr("PK_Matriz")
                ObjTurma.CodigoMISI = TalvezCodDisc
                ObjTurma.PodeMexerCodMISI = PodeMexerCodMisi
                ObjTurma.ParametroDisciplinaMISI = DiscParam
                ObjTurma.ExportarParaMISI = True
                ObjTurma.AppItem = AppItem.MilaLia
                ' The user name is cut to its first 50 characters; a shorter name is passed
                ' unchanged.
                ObjTurma.Save(Left(User, 50))

            End If
        Next
        ' Matrices collected above are kept. Rows with a null matrix fail the NOT IN test, so they
        ' are not deleted. A class with no offer gets 0 on the list, so it is never empty and the
        ' class's records are still removed.
        If ListaMatriz.Count = 0 Then ListaMatriz.Add(0)
        ' Selects this class's records whose matrix is not on the keep list, limited to the
        ' MilaLia app item so vocational records are untouched.
        Dim dsDisciplinasToDelete = DALENSINOBASICO.DB.Select() _
                        .From(DisciplinaTurmaMISI.Schema) _
                        .Where(DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma).
                        And(DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular).NotIn(ListaMatriz).
                        And(DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(AppItem.MilaLia) _
                        .ExecuteDataSet


        ' One log service serves every deletion of this call.
        Dim LogServ As New EnsinoBasico.LogService("CriaApagaRegistosTabelaDisciplinasTurmaMISI@MISIService", "")
        For Each dr As DataRow In dsDisciplinasToDelete.Tables(0).Rows
            ' The row is deleted first; the values logged below come from the DataRow fetched
            ' earlier, so they are still available.
            DisciplinaTurmaMISI.Delete(CInt(dr("Pk_DisciplinaTurmaMISI")))

            ' Each field falls back to a default (0, False or empty) so a null column still
            ' produces a log entry.
            Dim PK_DisciplinaTurmaMISI = dr.Try(DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI, 0)
            Dim Fk_Turma = dr.Try(DisciplinaTurmaMISI.Columns.Fk_Turma, 0)
            Dim CodigoMISI = dr.Try(DisciplinaTurmaMISI.Columns.CodigoMISI, 0)
            Dim PodeMexerCodMISI = dr.Try(Of Boolean)(DisciplinaTurmaMISI.Columns.PodeMexerCodMISI, False)
            Dim ParametroDisciplinaMISI = dr.Try(Of String)(DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI, "")
            Dim Fk_MatrizCurricular = dr.Try(DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular, 0)
            Dim ExportarParaMISI = dr.Try(Of Boolean)(DisciplinaTurmaMISI.Columns.ExportarParaMISI, False)

            ' The entry carries a fixed identifier string and every column value of the deleted
            ' record, which no longer exists in the table after the delete.
            LogServ.SetLog("f61e457f-13ba-4a80-b548-0d0531ffaddf", "pk:" & PK_DisciplinaTurmaMISI &
                            " / fk_turma:" & Fk_Turma &
                            " / codigomisi:" & CodigoMISI &
                            " / podemexercodmisi:" & PodeMexerCodMISI &
                            " / parametrodisciplinasmisi:" & ParametroDisciplinaMISI &
                            " / fk_matrizcurricular:" & Fk_MatrizCurricular &
                            " / exportarparamisi:" & ExportarParaMISI, Nothing, "")
        Next

    End Sub

End Class
End Namespace
