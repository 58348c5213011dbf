' Manages difficulty categories and their difficulties through SubSonic queries and active
' records. An instance is bound to one category, loaded by key or by discipline, school year and
' description, and its instance methods use _idCategoria to create, check and delete difficulties
' and the category itself. Shared helpers list categories and difficulties and find the
' DificuldadesRelatorio and LinhasApoio rows that point at a difficulty. Deletions are guarded: a
' difficulty with LinhasApoio rows, or a category with difficulties, is kept, so
' RemoveDificuldadeAndAllRellations clears the dependent rows before it deletes.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports SubSonic.Extensions
Imports TalroZo.DALDTOs

Public Class CategoriasDificuldadesApoio
    ''' <summary>
    ''' These fields are filled together by CarregarVariaveisCategoria. When a constructor finds no
    ''' category they keep their defaults (0 and Nothing), and the instance methods then work
    ''' against category 0.
    ''' </summary>
    Private _idCategoria As Integer
    Private _idDisciplina As Integer
    Private _anoLectivo As Integer
    Private _Descricao As String

    ''' <summary>
    ''' A key of 0 builds an unbound object, as RemoveDificuldadeAndAllRellations does, because
    ''' ApagaDificuldade does not use the category.
    ''' </summary>
    Public Sub New(idCategoria As Integer)
        If idCategoria = 0 Then Return
        CarregarVariaveisCategoria(idCategoria)
    End Sub

    Public Sub New(idDisciplina As Integer, anoLectivo As Integer, Descricao As String)
        ' The lookup does not filter on Fk_Curso, unlike EstaCategoriaExiste, so categories with
        ' the same discipline, year and description in different courses are not told apart here.
        ' A result of 0 leaves the object unbound.
        Dim id = DarIdCategoriaDificuldade(idDisciplina, anoLectivo, Descricao)
        If id = 0 Then Return
        CarregarVariaveisCategoria(id)
    End Sub

    ''' <summary>
    '''     Carrega as relaçoes de todos os relatórios que sao usadas numa determinada dificuldade
    ''' </summary>
    Public Shared Function GetDificuldadesRelatoriosByDificuldade(idDificuldade As Integer) As List(Of Integer)
        ' Collects the keys of DificuldadesRelatorio rows whose Fk_Dificuldade matches, passed
        ' through the table.Distinct extension on the key column. An unknown id gives an empty
        ' list.
        Dim l As New List(Of Integer)
        Dim table = DB.Select(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio).From(DificuldadesRelatorio.Schema).
            Where(DificuldadesRelatorio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade).
            ExecuteDataSet().Tables(0)
        l.AddRange(table.Distinct(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio))
        Return l
    End Function


    Private Sub CarregarVariaveisCategoria(idCategoria As Integer)
        ' The record is loaded by key, but _idCategoria is taken from the argument, not from the
        ' loaded record.
        Dim categoria As New CategoriasDificuldade(idCategoria)

        _Descricao = categoria.Descricao
        _idDisciplina = categoria.Fk_Disciplina
        _anoLectivo = categoria.AnoLectivo
        _idCategoria = idCategoria
    End Sub

    Private Shared Function DarIdCategoriaDificuldade(idDisciplina As Integer, anoLectivo As Integer,
                                                      Descricao As String) _
        As Integer
        ' ExecuteScalar reads the key column of the matching row, and the constructor treats a
        ' result of 0 as no category.
        Return _
            DB.Select(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade).From(CategoriasDificuldade.Schema).
                Where(CategoriasDificuldade.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(
                CategoriasDificuldade.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(
                CategoriasDificuldade.Columns.Descricao).IsEqualTo(Descricao).ExecuteScalar(Of Integer)()
    End Function

    Public Shared Function GetDificuldadeTemRelacoes(idDificuldade As Integer) As List(Of Integer)
        Dim l As New List(Of Integer)
        ' Returns the keys of the LinhasApoio rows that reference the difficulty, which
        ' RemoveDificuldadeAndAllRellations deletes one by one.
        Dim table = DB.Select(LinhasApoio.Columns.Pk_LinhasApoio).From(LinhasApoio.Schema) _
            .Where(LinhasApoio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade) _
            .ExecuteDataSet().Tables(0)
        l.AddRange(table.Distinct(LinhasApoio.Columns.Pk_LinhasApoio))
        Return l
    End Function

    Protected Friend Shared Function GetCategoriasExistentes(fkCurso As Integer, AnoLectivo As Integer) _
        As CategoriasDificuldadeCollection
        ' Selects all columns of the categories for one course and school year.
        Return _
            DB.Select().From(CategoriasDificuldade.Schema).Where(CategoriasDificuldade.Columns.Fk_Curso).
                IsEqualTo(fkCurso).And(CategoriasDificuldade.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                ExecuteAsCollection(Of CategoriasDificuldadeCollection)
    End Function

    Protected Friend Shared Function GetDificuldadesExistentes(fksCategorias As IEnumerable(Of Integer)) _
        As DificuldadeCollection
        ' Loads every difficulty whose category is in fksCategorias. For example, ids {3, 7}
        ' return the difficulties of both categories in one query.
        Return _
            DB.Select().From(Dificuldade.Schema).Where(Dificuldade.Columns.Fk_CategoriaDificuldade).In(
                fksCategorias).ExecuteAsCollection(Of DificuldadeCollection)
    End Function

    Public Shared Function CriarNovaCategoria(Descricao As String, idDisciplina As Integer, idCurso As Integer,
                                              anoLectivo As Integer, user As String, ip As String) _
        As Integer
        ' An empty description, a zero discipline or a zero year returns 0 without touching the
        ' database; idCurso may be 0.
        If Descricao <> "" AndAlso idDisciplina <> 0 AndAlso anoLectivo <> 0 Then
            ' Duplicates are judged on discipline, year, description and course together and also
            ' return 0, so callers cannot tell a duplicate from invalid input.
            If EstaCategoriaExiste(idDisciplina, anoLectivo, Descricao, idCurso) Then Return 0
            Dim novaCategoria As New CategoriasDificuldade
            novaCategoria.Descricao = Descricao
            novaCategoria.Fk_Disciplina = idDisciplina
            novaCategoria.AnoLectivo = anoLectivo
            novaCategoria.Fk_Curso = idCurso
            ' Save stamps audit data built from user and ip, limited to the ModifiedBy column
            ' length. The new key is read from the record after the save.
            novaCategoria.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip,
                                                                        CategoriasDificuldade.ModifiedByColumn.
                                                                            MaxLength))
            Return novaCategoria.Pk_CategoriaDificuldade
        End If
        Return 0
    End Function

    Public Sub GravaDificuldades(lista As List(Of DtoDificuldadesCursos), user As String, ip As String)
        ' Returns before any query when lista.HasItems() is false.
        If Not lista.HasItems() Then Return
        Dim col As New DificuldadeCollection
        ' One query loads every record whose key appears in the list. A dto whose key is not
        ' found, such as 0, gets a new Dificuldade.
        Dim existentes = (New DificuldadeCollection).Where(Dificuldade.Columns.Pk_Dificuldade, Comparison.In,
                                                  lista.Select(Function(l) l.idDificuldade).Distinct()).Load()
        For Each [dto] In lista
            Dim idDificuldade = dto.idDificuldade
            Dim disic = existentes.ToList().FirstOrDefault(Function(x) x.Pk_Dificuldade = idDificuldade)
            If disic Is Nothing Then disic = New Dificuldade
            disic.Fk_CategoriaDificuldade = dto.idCategoria
            disic.Descricao = dto.descricaoDificuldade
            ' Only changed records are queued, so an unchanged dto causes no write. All queued
            ' records go out in one BatchSave.
            If disic.IsDirty Then col.Add(disic)
        Next
        col.BatchSave(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, Dificuldade.ModifiedByColumn.MaxLength))
    End Sub


    Public Function CriaDificuldade(id As Integer, descricao As String, user As String,
                                    verificaSeExisteComMesmaDescrCategoria As Boolean, ip As String) As Integer
        ' The duplicate check only blocks creation: with id = 0 and an existing description in
        ' this category the method returns 0. An update of a nonzero id goes ahead even when the
        ' description repeats.
        If verificaSeExisteComMesmaDescrCategoria Then
            If VerificaSeADificuldadeJaExiste(descricao) AndAlso id = 0 Then Return 0
        End If

        ' A nonzero id loads that record, and the save updates it and moves it to this object's
        ' category. An id of 0 inserts a new row and returns its new key.
        Dim dif As New Dificuldade(id)
        dif.Descricao = descricao
        dif.Fk_CategoriaDificuldade = _idCategoria
        dif.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, Dificuldade.ModifiedByColumn.MaxLength))
        Return dif.Pk_Dificuldade
    End Function

    Public Shared Sub RemoveDificuldadeAndAllRellations(idDificuldade As Integer, user As String, ip As String)
        ' Order matters: ApagaDificuldade refuses while LinhasApoio rows reference the difficulty,
        ' so report links and lines are deleted first, with one Delete per key.
        For Each id In GetDificuldadesRelatoriosByDificuldade(idDificuldade)
            ActiveRecord(Of DificuldadesRelatorio).Delete(id)
        Next
        For Each id In GetDificuldadeTemRelacoes(idDificuldade)
            ActiveRecord(Of LinhasApoio).Delete(id)
        Next
        Dim c As New CategoriasDificuldadesApoio(0)
        c.ApagaDificuldade(idDificuldade, user, ip)
    End Sub

    Public Function ApagaDificuldade(idDificuldade As Integer, user As String, ip As String) As Boolean
        ' Returns False for key 0 or when any LinhasApoio row still points at the difficulty.
        ' Otherwise it reports whether the delete removed at least one row.
        If idDificuldade = 0 Then Return False
        If VerificaSeEstaDificuldadeTemRelacoes(idDificuldade) Then Return False
        Dim log = New EnsinoBasico.LogService(user, ip)
        Dim dif = New Dificuldade(idDificuldade)
        ' The log entry, tagged with this fixed identifier, is written only when the record was
        ' found, and before it is deleted.
        If Not dif.IsNew Then log.SetLog(Of Dificuldade)("18CABB2F-1A4D-4C5E-8789-6EB77F784354", dif)
        Return ActiveRecord(Of Dificuldade).Delete(idDificuldade) > 0
    End Function

    Public Sub ApagaCategoria(user As String, ip As String)
        ' An unbound object, whose category was not found, deletes nothing.
        If _idCategoria = 0 Then Return

        ' A category that still has any difficulty is kept, so its difficulties must be removed
        ' first.
        If VerificaSeEstaCategoriaTemRelacoes() Then Return
        Dim log = New EnsinoBasico.LogService(user, ip)
        Dim c = New CategoriasDificuldade(_idCategoria)
        If Not c.IsNew Then log.SetLog(Of CategoriasDificuldade)("18CABB2F-1A4D-4C5E-8789-06D5C66C7762", c)
        ActiveRecord(Of CategoriasDificuldade).Delete(_idCategoria)
    End Sub

    Public Shared Function EstaCategoriaExiste(idDisciplina As Integer, anoLectivo As Integer, Descricao As String,
                                               idCurso As Integer) _
        As Boolean
        ' Counts the matching categories and returns true for one or more, so the result stays
        ' true even when the table holds duplicates.
        Return _
            DB.Select(Count(CategoriasDificuldade.Pk_CategoriaDificuldadeColumn)).From(
                CategoriasDificuldade.Schema).Where(
                CategoriasDificuldade.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(
                CategoriasDificuldade.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(
                CategoriasDificuldade.Columns.Descricao).IsEqualTo(Descricao).
                And(CategoriasDificuldade.Columns.Fk_Curso).IsEqualTo(idCurso).
                ExecuteScalar(Of Integer)() > 0
    End Function

    Private Function VerifaSeExisteDificuldadePorId(id As Integer) As Integer
        ' Matches on both this object's category and the given key, so a difficulty from another
        ' category does not count.
        Return _
            DB.Select(Dificuldade.Columns.Pk_Dificuldade).From(Dificuldade.Schema) _
                .Where(Dificuldade.Columns.Fk_CategoriaDificuldade).IsEqualTo(_idCategoria) _
                .And(Dificuldade.Columns.Pk_Dificuldade).IsEqualTo(id) _
                .ExecuteScalar(Of Integer)
    End Function

    ''' <summary>
    ''' Verifica se uma dificuldade possui relações com um plano de apoio
    ''' </summary>
    Public Function VerificaSeEstaDificuldadeTemRelacoes(idDificuldade As Integer) As Boolean
        ' Counts the LinhasApoio rows for the difficulty; ApagaDificuldade uses this as its guard.
        Return _
            DB.Select(Count(LinhasApoio.Pk_LinhasApoioColumn)).From(LinhasApoio.Schema) _
                .Where(LinhasApoio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade) _
                .ExecuteScalar(Of Integer) > 0
    End Function

    Public Function VerificaSeADificuldadeJaExiste(descricao As String) As Boolean
        ' Matches the exact description within this object's category only, so the same text in
        ' another category is not a duplicate.
        Return _
            DB.Select(Count(Dificuldade.Pk_DificuldadeColumn)).From(Dificuldade.Schema) _
                .Where(Dificuldade.Columns.Fk_CategoriaDificuldade).IsEqualTo(_idCategoria) _
                .And(Dificuldade.Columns.Descricao).IsEqualTo(descricao) _
                .ExecuteScalar(Of Integer) > 0
    End Function


    Public Function VerificaSeEstaCategoriaTemRelacoes() As Boolean
        ' Counts the difficulties of this category; ApagaCategoria uses this as its guard.
        Return _
            DB.Select(Count(Dificuldade.Pk_DificuldadeColumn)).From(Dificuldade.Schema) _
                .Where(Dificuldade.Columns.Fk_CategoriaDificuldade).IsEqualTo(_idCategoria) _
                .ExecuteScalar(Of Integer) > 0
    End Function

    Public Function VerificaSeEstaDificuldadeTemRelatorios(idDificuldade As Integer) As Boolean
        ' Counts the DificuldadesRelatorio rows for the difficulty. The delete guards in this
        ' class do not call it.
        Return _
            DB.Select(Count(DificuldadesRelatorio.Pk_DificuldadeRelatorioColumn)).From(
                DificuldadesRelatorio.Schema) _
                .Where(DificuldadesRelatorio.Columns.Fk_Dificuldade).IsEqualTo(idDificuldade) _
                .ExecuteScalar(Of Integer) > 0
    End Function
End Class
