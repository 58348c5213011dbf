' Builds lookup dictionaries that map record keys to display text: class names, subject names,
' student names with case numbers, and course names, read from several data schemas. Most
' functions follow the same path. They start with key 0 mapped to empty text and return early on
' empty input. They fetch rows for the distinct keys in lists of up to 2000 and merge the results
' into one table. Then they write each row's text over its entry. Some output depends on shared
' state: AnoLectivoSelecionado and the SubSistema checks.
Imports InovarDal.DALENSINOBASICO
Imports System.Web
Imports System.Web.Caching
Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports System.Data.DataTableExtensions

Namespace EnsinoBasico
Partial Public Class UtilService

#Region "HashNomes"

    ''' <summary>
    ''' Returns class display names from the basic-education schema, optionally prefixed with the
    ''' school-year name and followed by sufixo. Every requested key, plus 0, is present in the
    ''' result, so callers can index it without a missing-key error.
    ''' </summary>
    Public Shared Function HashNomesTurmas(pkTurmas As IEnumerable(Of Integer), Optional ComAno As Boolean = False, Optional separador As String = " - ", Optional sufixo As String = "") As Dictionary(Of Integer, String)
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtTurmas As New DataTable
        Dim _hash As New Dictionary(Of Integer, String)
        ' Key 0 is present even when the function returns at the next line, so a caller indexing a
        ' null foreign key stored as 0 still gets empty text.
        _hash(0) = ""

        If Not pkTurmas.HasItems Then Return _hash
        ' Every requested key is seeded with empty text before querying, so classes with no row
        ' still resolve. Union removes duplicates, so for example {5, 5, 7} becomes {5, 7, 0} and
        ' ToDictionary does not throw on repeated keys.
        _hash = pkTurmas.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) "")

        ' One query runs per list returned by GetSplittedList for the distinct keys with size
        ' 2000. Merge accumulates each result into dtTurmas, which takes its columns from the
        ' first merged table.
        For Each listaPkTurmas In _GlobalUtilService.GetSplittedList(pkTurmas.Distinct, 2000)
            dtTurmas.Merge(
                DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.AnoLectivo).
                From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(listaPkTurmas).ExecuteDataSet.Tables(0)
            )
        Next

        ' With no matching rows the seeded dictionary is returned, so every requested key maps to
        ' empty text.
        If IsNothing(dtTurmas) OrElse dtTurmas.Rows.Count = 0 Then Return _hash

        Dim _HashNomeAnoEscolar As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)
        Dim action As Action(Of Data.DataRow)

        If ComAno Then
            ' The school-year names are loaded once for the distinct Fk_Ano values in the fetched
            ' rows. The per-row lambda then reads them from this dictionary instead of querying
            ' per class.
            _HashNomeAnoEscolar = HashNomeAnoEscolar(dtTurmas.Distinct(DALENSINOBASICO.Turma.Columns.Fk_Ano))

            action = Sub(x)

                         ' The text is the year designation, then separador, then the class
                         ' designation. For example, a year named "7º" with the default " - " and
                         ' class "B" gives "7º - B". A null Fk_Ano is read as 0 by Try and looked
                         ' up under that key.
                         Dim _TextoTurma As String = _HashNomeAnoEscolar(x.Try(DALENSINOBASICO.Turma.Columns.Fk_Ano, 0)).Designacao & separador & x(DALENSINOBASICO.Turma.Columns.Designacao)
                         ' The condition reduces to one rule. sufixo is skipped only when the
                         ' row's AnoLectivo equals AnoLectivoSelecionado and the text already
                         ' contains that year. In every other case, including rows from another
                         ' year, sufixo is appended.
                         If (x(DALENSINOBASICO.Turma.Columns.AnoLectivo) = AnoLectivoSelecionado AndAlso _TextoTurma.Contains(AnoLectivoSelecionado) = False) OrElse x(DALENSINOBASICO.Turma.Columns.AnoLectivo) <> AnoLectivoSelecionado Then _TextoTurma &= sufixo

                         ' The row key comes from the queried table, so this overwrites the empty
                         ' text seeded for the same key.
                         _hash(x(DALENSINOBASICO.Turma.Columns.Pk_Turma)) = _TextoTurma
                     End Sub
        Else
            _HashNomeAnoEscolar = New Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)

            action = Sub(x)
                         Dim _TextoTurma As String = x(DALENSINOBASICO.Turma.Columns.Designacao)
                         ' Same sufixo rule as the ComAno branch, applied to the bare class
                         ' designation.
                         If (x(DALENSINOBASICO.Turma.Columns.AnoLectivo) = AnoLectivoSelecionado AndAlso _TextoTurma.Contains(AnoLectivoSelecionado) = False) OrElse x(DALENSINOBASICO.Turma.Columns.AnoLectivo) <> AnoLectivoSelecionado Then _TextoTurma &= sufixo

                         _hash(x(DALENSINOBASICO.Turma.Columns.Pk_Turma)) = _TextoTurma
                     End Sub
        End If

        ' Each fetched row runs the branch chosen above once. The branch is picked before the
        ' loop, so the ComAno test is not repeated per row.
        For Each row As DataRow In dtTurmas.Rows
            action(row)
        Next

        Return _hash
    End Function

    ''' <summary>
    ''' Returns class designations from the professional-education schema. Unlike HashNomesTurmas,
    ''' requested keys are not seeded, so a key with no matching row is absent from the result.
    ''' Indexing such a key raises KeyNotFoundException.
    ''' </summary>
    Public Shared Function HashNomesTurmasProfissional(pkTurmas As IEnumerable(Of Integer), Optional ComAno As Boolean = False, Optional AnoCurricular123 As Boolean = False, Optional separador As String = " - ", Optional sufixo As String = "") As Dictionary(Of Integer, String)
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtTurmas As New DataTable
        Dim _hash As New Dictionary(Of Integer, String)
        _hash(0) = ""

        ' When SubSistema reports no professional subsystem, only the key 0 entry is returned and
        ' no query runs.
        If Not pkTurmas.HasItems OrElse Not SubSistema.TemProfissional(False) Then Return _hash

        For Each listaPkTurmas In _GlobalUtilService.GetSplittedList(pkTurmas.Distinct, 2000)
            ' Each list of keys is queried against the BriteRix.DAL Turma table, and the results
            ' are merged into dtTurmas.
            dtTurmas.Merge(
                BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, BriteRix.DAL.Turma.Columns.Designacao, BriteRix.DAL.Turma.Columns.Fk_Ano).
                From(BriteRix.DAL.Turma.Schema).Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(listaPkTurmas).ExecuteDataSet.Tables(0)
            )
        Next

        If IsNothing(dtTurmas) OrElse dtTurmas.Rows.Count = 0 Then Return _hash

        Dim action As Action(Of Data.DataRow)

        If ComAno Then
            action = Sub(x)
                         Dim _TextoTurma As String = x(BriteRix.DAL.Turma.Columns.Designacao)
                         _hash(x(BriteRix.DAL.Turma.Columns.Pk_Turma)) = _TextoTurma
                     End Sub
        Else
            action = Sub(x)
                         Dim _TextoTurma As String = x(BriteRix.DAL.Turma.Columns.Designacao)
                         _hash(x(BriteRix.DAL.Turma.Columns.Pk_Turma)) = _TextoTurma
                     End Sub
        End If

        For Each row As DataRow In dtTurmas.Rows
            action(row)
        Next

        Return _hash
    End Function

    ''' <summary>
    ''' Returns class designations from the recurrent-education schema, optionally followed by the
    ''' school-year name. Keys are not seeded, so classes without rows are missing from the result.
    ''' </summary>
    Public Shared Function HashNomesTurmasRecorrente(pkTurmas As IEnumerable(Of Integer), Optional ComAno As Boolean = False) As Dictionary(Of Integer, String)

        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtTurmas As New DataTable
        Dim _hash As New Dictionary(Of Integer, String)
        _hash(0) = ""

        ' If SubSistema reports no recurrent subsystem, only key 0 is returned.
        If Not pkTurmas.HasItems OrElse Not SubSistema.TemRecorrente() Then Return _hash

        For Each listaPkTurmas In _GlobalUtilService.GetSplittedList(pkTurmas.Distinct, 2000)
            ' The inner join to NomeAnoEscolar brings the year designation in under the alias
            ' "Ano". A class whose Fk_Ano has no matching year row is therefore not returned at
            ' all.
            dtTurmas.Merge(
                GalmelioRecorrenteDAL.DAL.DB.Select(GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma, GalmelioRecorrenteDAL.DAL.Turma.Columns.Designacao, GalmelioRecorrenteDAL.DAL.Tables.NomeAnoEscolar & "." & GalmelioRecorrenteDAL.DAL.NomeAnoEscolar.Columns.Designacao & " AS Ano").
                From(GalmelioRecorrenteDAL.DAL.Turma.Schema).
                InnerJoin(GalmelioRecorrenteDAL.DAL.NomeAnoEscolar.Pk_NomeAnoEscolarColumn, GalmelioRecorrenteDAL.DAL.Turma.Fk_AnoColumn).
                Where(GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma).In(listaPkTurmas).ExecuteDataSet.Tables(0)
            )
        Next

        If IsNothing(dtTurmas) OrElse dtTurmas.Rows.Count = 0 Then Return _hash

        Dim action As Action(Of Data.DataRow)

        If ComAno Then
            action = Sub(x)
                         ' The separator is fixed here. For example, class "B" in year "10º" gives
                         ' "B - 10º".
                         Dim _TextoTurma As String = x(GalmelioRecorrenteDAL.DAL.Turma.Columns.Designacao) & " - " & x("Ano")

                         _hash(x(GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma)) = _TextoTurma
                     End Sub
        Else
            action = Sub(x)
                         Dim _TextoTurma As String = x(GalmelioRecorrenteDAL.DAL.Turma.Columns.Designacao)

                         _hash(x(GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma)) = _TextoTurma
                     End Sub
        End If

        For Each row As DataRow In dtTurmas.Rows
            action(row)
        Next

        Return _hash
    End Function

    ''' <summary>
    ''' Returns each subject's NomeExtenso from the basic-education schema. Every requested key,
    ''' plus 0, is seeded with empty text first.
    ''' </summary>
    Public Shared Function HashNomesDisciplinas(pkDisciplinas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtDisciplinas As New DataTable
        Dim _hash As New Dictionary(Of Integer, String)
        _hash(0) = ""

        If Not pkDisciplinas.HasItems Then Return _hash
        _hash = pkDisciplinas.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) "")

        For Each listaPkDisciplinas In _GlobalUtilService.GetSplittedList(pkDisciplinas.Distinct, 2000)
            dtDisciplinas.Merge(
                DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso).
                From(DALENSINOBASICO.Disciplina.Schema).Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(listaPkDisciplinas).ExecuteDataSet.Tables(0)
            )
        Next

        If IsNothing(dtDisciplinas) OrElse dtDisciplinas.Rows.Count = 0 Then Return _hash
        For Each row As DataRow In dtDisciplinas.Rows
            ' Try falls back to 0 and "" for null columns. A row with a null name therefore keeps
            ' empty text under its key.
            _hash(row.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = row.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
        Next

        Return _hash
    End Function

    ''' <summary>
    ''' Returns subject NomeExtenso values from the professional schema. Requested keys are seeded
    ''' only when the professional subsystem is present.
    ''' </summary>
    Public Shared Function HashNomesDisciplinasProfissional(pkDisciplinas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtDisciplinas As New DataTable
        Dim _hash As New Dictionary(Of Integer, String)
        _hash(0) = ""

        ' Without the professional subsystem the result holds only key 0 and no requested keys, so
        ' callers must not index them.
        If Not pkDisciplinas.HasItems OrElse Not SubSistema.TemProfissional(False) Then Return _hash
        _hash = pkDisciplinas.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) "")

        ' Profissional
        If SubSistema.TemProfissional(False) Then
            ' The keys in each list are made distinct again before the IN filter, and the results
            ' are merged into dtDisciplinas.
            For Each listaPkDisciplinas In _GlobalUtilService.GetSplittedList(pkDisciplinas.Distinct, 2000)
                dtDisciplinas.Merge(
                    BriteRix.DAL.DB.Select(BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, BriteRix.DAL.Disciplina.Columns.NomeExtenso).
                    From(BriteRix.DAL.Disciplina.Schema).Where(BriteRix.DAL.Disciplina.Columns.Pk_Disciplina).In(listaPkDisciplinas.Distinct).ExecuteDataSet.Tables(0)
                )
            Next

            If IsNothing(dtDisciplinas) OrElse dtDisciplinas.Rows.Count = 0 Then Return _hash
            For Each row As DataRow In dtDisciplinas.Rows
                ' Each row overwrites its seeded entry, and null columns fall back to 0 and "".
                _hash(row.Try(BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, 0)) = row.Try(BriteRix.DAL.Disciplina.Columns.NomeExtenso, "")
            Next
        End If

        Return _hash
    End Function

    ''' <summary>
    ''' Chooses the data source by app. A value of 1 reads professional subjects, and any other
    ''' value reads basic-education subjects. Both are reshaped into (NomeExtenso, Sigla) tuples
    ''' keyed like the source dictionary, so the result has exactly the keys that the source
    ''' dictionary holds.
    ''' </summary>
    Public Shared Function HashNomeESiglaDisciplinas(app As Integer, idsDisciplina As IEnumerable(Of Integer)) As Dictionary(Of Integer, Tuple(Of String, String)) 'Item1: Nome; Item:2: Sigla

        If app = 1 Then
            Return HashDisciplinasProfissional(idsDisciplina).ToDictionary(Function(x) x.Key, Function(z) Tuple.Create(z.Value.NomeExtenso, z.Value.Sigla))
        Else
            Return HashDisciplinas(idsDisciplina).ToDictionary(Function(x) x.Key, Function(z) Tuple.Create(z.Value.NomeExtenso, z.Value.Sigla))
        End If
    End Function

    ''' <summary>
    ''' Returns student names from IdentAluno. Every requested key, plus 0, starts with empty text,
    ''' so students without a row still resolve.
    ''' </summary>
    Public Shared Function HashNomesAlunos(pkAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtAlunos As New DataTable
        Dim _hash As New Dictionary(Of Integer, String)
        _hash(0) = ""

        If Not pkAlunos.HasItems Then Return _hash
        _hash = pkAlunos.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) "")

        For Each listaPkAlunos In _GlobalUtilService.GetSplittedList(pkAlunos.Distinct, 2000)
            dtAlunos.Merge(
                GalmelioDal.DALIDENT.DB.Select(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, GalmelioDal.DALIDENT.IdentAluno.Columns.Nome).
                From(GalmelioDal.DALIDENT.IdentAluno.Schema).Where(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(listaPkAlunos).ExecuteDataSet.Tables(0)
            )
        Next

        If IsNothing(dtAlunos) OrElse dtAlunos.Rows.Count = 0 Then Return _hash
        For Each row As DataRow In dtAlunos.Rows
            _hash(row.Try(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = row.Try(GalmelioDal.DALIDENT.IdentAluno.Columns.Nome, "")
        Next

        Return _hash
    End Function

    ''' <summary>
    ''' Returns each student's case number and name as a tuple. Missing students and key 0 keep the
    ''' default (0, "").
    ''' </summary>
    Public Shared Function HashProcessosENomesAlunos(pkAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Tuple(Of Integer, String))
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim dtAlunos As New DataTable
        Dim _hash As New Dictionary(Of Integer, Tuple(Of Integer, String))
        _hash(0) = Tuple.Create(Of Integer, String)(0, "")

        If Not pkAlunos.HasItems Then Return _hash
        ' The seeded tuple uses the same (0, "") default as key 0, so callers cannot tell an
        ' unfound student from one whose case number is 0 and whose name is empty.
        _hash = pkAlunos.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) Tuple.Create(Of Integer, String)(0, ""))

        For Each listaPkAlunos In _GlobalUtilService.GetSplittedList(pkAlunos.Distinct, 2000)
            dtAlunos.Merge(
                GalmelioDal.DALIDENT.DB.Select(
                    GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, GalmelioDal.DALIDENT.IdentAluno.Columns.Nome, GalmelioDal.DALIDENT.IdentAluno.Columns.NumeroProcesso).
                    From(GalmelioDal.DALIDENT.IdentAluno.Schema).Where(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(listaPkAlunos).ExecuteDataSet.Tables(0)
            )
        Next

        If IsNothing(dtAlunos) OrElse dtAlunos.Rows.Count = 0 Then Return _hash
        For Each row As DataRow In dtAlunos.Rows
            ' Item1 takes NumeroProcesso and Item2 takes Nome. A null column falls back to 0 or ""
            ' through Try.
            _hash(row.Try(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = Tuple.Create(row.Try(GalmelioDal.DALIDENT.IdentAluno.Columns.NumeroProcesso, 0), row.Try(GalmelioDal.DALIDENT.IdentAluno.Columns.Nome, ""))
        Next

        Return _hash
    End Function

    ''' <summary>
    ''' Returns course display names, using the DecretoLei column for most teaching levels. With
    ''' IncluirDL, the official decree text is appended in parentheses. Every requested key, plus 0,
    ''' is seeded with empty text.
    ''' </summary>
    Public Shared Function HashNomesCursos(pksCursos As IEnumerable(Of Integer), Optional IncluirDL As Boolean = False) As Dictionary(Of Integer, String)
        Dim _GlobalUtilService As New TalroZo.GLOBAL_.UtilService
        Dim serviceNovoLayout = New TurmaServiceNovoLayout
        Dim _hash As New Dictionary(Of Integer, String)
        _hash(0) = ""

        If Not pksCursos.HasItems Then Return _hash
        _hash = pksCursos.Union({0}).Distinct.ToDictionary(Function(x) x, Function(z) "")

        Dim _sqlBase = ""

        ' The self-join pairs a non-official course (CursoOficial = 0) with the official course
        ' that shares its Codigo_Interno. DecretoLeiOficial takes the official course's
        ' DecretoLei, and ISNULL falls back to the course's own DecretoLei when no official match
        ' exists. Official courses never match the join, so they always use their own value.
        If IncluirDL Then
            _sqlBase = "SELECT " & String.Join(", ",
                               "c." & Curso.Columns.Pk_Curso,
                               "c." & Curso.Columns.Nome,
                               "c." & Curso.Columns.DecretoLei,
                               "c." & Curso.Columns.Fk_NivelEnsino,
                               "ISNULL(co." & Curso.Columns.DecretoLei & ", c." & Curso.Columns.DecretoLei & ") AS DecretoLeiOficial") &
                       " FROM " & Tables.Curso & " c" &
                       " LEFT JOIN " & Tables.Curso & " co" &
                       " ON c." & Curso.Columns.Codigo_Interno & " = co." & Curso.Columns.Codigo_Interno &
                       " AND co." & Curso.Columns.CursoOficial & " = 1 AND c." & Curso.Columns.CursoOficial & " = 0 " &
                       " WHERE c." & Curso.Columns.Pk_Curso & " IN "
        Else
            ' A literal '' AS DecretoLeiOficial column keeps the column set the same as the
            ' IncluirDL query. The row loop can then read DecretoLeiOficial in both cases.
            _sqlBase = DB.Select(Curso.Columns.Pk_Curso, Curso.Columns.Nome, Curso.Columns.DecretoLei, Curso.Columns.Fk_NivelEnsino, "'' AS DecretoLeiOficial").From(Curso.Schema).BuildSqlStatement() & " WHERE " & Curso.Columns.Pk_Curso & " IN "
        End If

        For Each listaPksCursos In _GlobalUtilService.GetSplittedList(pksCursos.Distinct, 2000)
            ' The statement is completed by appending BuildIN for the current list of integer
            ' keys. Each list's table is processed here directly rather than merged.
            Dim _Table As DataTable = SQL.Q(BdItem.BD_Ensino_Basico, _sqlBase & TalroZo.GLOBAL_.UtilService.BuildIN(listaPksCursos, ""), SQL.EmptyParam)

            For Each row As DataRow In _Table.Rows
                Dim _nomeCurso As String = row.Try(Curso.Columns.Nome, "")

                Dim _pkCurso As Integer = row.Try(Curso.Columns.Pk_Curso, 0)
                Dim _fkNivelEnsino As Integer = row.Try(Curso.Columns.Fk_NivelEnsino, 0)
                Dim _decretLeiOficial As String = row.Try("DecretoLeiOficial", "")

                ' VerificaNivel returns per-level flags for the course's Fk_NivelEnsino. Only the
                ' CEF flag is consulted below, and it is read by indexer, so it must be among the
                ' returned keys.
                Dim _nivelEnsino As Dictionary(Of NivelEnsino, Boolean) = serviceNovoLayout.VerificaNivel(_fkNivelEnsino)

                ' For any level other than CEF, the display text becomes the DecretoLei column in
                ' place of Nome. CEF courses keep their Nome.
                If Not _nivelEnsino(NivelEnsino.CEF) Then
                    _nomeCurso = row.Try(Curso.Columns.DecretoLei, "")
                End If

                ' The official decree is appended only with IncluirDL and only when the text does
                ' not already contain it. For example, text "X" with DecretoLeiOficial "Y" becomes
                ' "X (Y)", while text "Y" stays "Y".
                _hash(_pkCurso) = _nomeCurso & If(IncluirDL AndAlso Not _nomeCurso.Contains(_decretLeiOficial), " (" & _decretLeiOficial & ")", "")
            Next

        Next

        Return _hash
    End Function

#End Region

End Class
End Namespace
