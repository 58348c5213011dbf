' Builds dictionaries that map integer primary keys to rows from several data-access layers, so
' callers can resolve many foreign keys with one query instead of one query per key. Each Hash
' function selects the rows whose key column is in the given set and indexes the result by that
' key. The functions differ in how they treat keys with no matching row and key 0: some insert
' blank instances for missing keys, some add a blank entry for 0, and some do both or neither. The
' postal-code and teacher-name lookups query in batches through the global UtilService splitter,
' and the teacher-name lookup can prefer a short name through DaNomeReduzido.
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports BriteRix.DAL
Imports InovarRecorrenteDAL.DAL
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Public Class UtilService

#Region "Hashs"
    ''' <summary>
    ''' Returns an entry for every requested key. Found rows come from the query, unmatched keys get
    ''' a new empty NivelEnsino, and key 0 is always a blank instance, replacing any row fetched
    ''' under 0.
    ''' </summary>
    Public Shared Function HashNivelEnsino(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALMISI.NivelEnsino)
        Dim hash = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.NivelEnsino.Schema).Where(InovarDal.DALMISI.NivelEnsino.Columns.Pk_NivelEnsino).In(pks).ExecuteAsCollection(Of InovarDal.DALMISI.NivelEnsinoCollection)().ToDictionary(Function(x) x.Pk_NivelEnsino)

        ' The Where is evaluated lazily against the dictionary as it grows, so a key repeated in
        ' pks is added once and Add does not throw. For pks {3, 7, 7} with no row for 7, the first
        ' 7 is added and the second is skipped.
        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            hash.Add(pk, New InovarDal.DALMISI.NivelEnsino())
        Next

        ' Indexer assignment both adds key 0 and overwrites it if the query returned it, so a zero
        ' key always resolves without a KeyNotFoundException.
        hash(0) = New InovarDal.DALMISI.NivelEnsino()

        Return hash
    End Function

    ''' <summary>
    ''' Same contract as HashNivelEnsino, for Curso: every requested key and key 0 are present
    ''' afterwards.
    ''' </summary>
    Public Shared Function HashCurso(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Curso)
        Dim hash = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.Curso.Schema).Where(InovarDal.DALENSINOBASICO.Curso.Columns.Pk_Curso).In(pks).ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.CursoCollection)().ToDictionary(Function(x) x.Pk_Curso)

        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            hash.Add(pk, New InovarDal.DALENSINOBASICO.Curso())
        Next

        hash(0) = New InovarDal.DALENSINOBASICO.Curso()

        Return hash
    End Function

    ''' <summary>
    ''' Fills blanks for unmatched keys but adds no key 0 entry, so a lookup of 0 succeeds only if 0
    ''' was in pks.
    ''' </summary>
    Public Shared Function HashGrupoOpcaoDisciplinar(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALMISI.GrupoOpcaoDisciplinar)
        Dim hash = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.GrupoOpcaoDisciplinar.Schema).Where(InovarDal.DALMISI.GrupoOpcaoDisciplinar.Columns.Pk_GrupoOpcaoDisciplinar).In(pks).ExecuteAsCollection(Of InovarDal.DALMISI.GrupoOpcaoDisciplinarCollection)().ToDictionary(Function(x) x.Pk_GrupoOpcaoDisciplinar)

        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            ' Indexer assignment keeps a repeated key in pks from throwing.
            hash(pk) = New InovarDal.DALMISI.GrupoOpcaoDisciplinar()
        Next

        Return hash
    End Function

    ''' <summary>
    ''' Same contract as HashGrupoOpcaoDisciplinar: missing keys get blank OfertaTurno instances,
    ''' with no automatic 0 entry.
    ''' </summary>
    Public Shared Function HashOfertaTurno(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.OfertaTurno)
        Dim hash = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.OfertaTurno.Schema).Where(InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).In(pks).ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.OfertaTurnoCollection)().ToDictionary(Function(x) x.Pk_OfertaTurno)

        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            hash(pk) = New InovarDal.DALENSINOBASICO.OfertaTurno()
        Next

        Return hash
    End Function

    ''' <summary>
    ''' Only rows that exist plus key 0 end up in the dictionary. A requested key with no matching
    ''' row is absent, so callers need ContainsKey or TryGetValue for it.
    ''' </summary>
    Public Shared Function HashOfertaTurnoProfissional(pks As List(Of Integer)) As Dictionary(Of Integer, BriteRix.DAL.OfertaTurno)
        Dim hash = BriteRix.DAL.DB.Select().From(BriteRix.DAL.OfertaTurno.Schema).Where(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).In(pks).ExecuteAsCollection(Of BriteRix.DAL.OfertaTurnoCollection)().ToDictionary(Function(x) x.Pk_OfertaTurno)

        hash(0) = New BriteRix.DAL.OfertaTurno()

        Return hash
    End Function

    ''' <summary>
    ''' Same contract as HashOfertaTurnoProfissional, against the recorrente layer's OfertaTurno.
    ''' </summary>
    Public Shared Function HashOfertaTurnoRecorrente(pks As List(Of Integer)) As Dictionary(Of Integer, InovarRecorrenteDAL.DAL.OfertaTurno)
        Dim hash = InovarRecorrenteDAL.DAL.DB.Select().From(InovarRecorrenteDAL.DAL.OfertaTurno.Schema).Where(InovarRecorrenteDAL.DAL.OfertaTurno.Columns.Pk_OfertaTurno).In(pks).ExecuteAsCollection(Of InovarRecorrenteDAL.DAL.OfertaTurnoCollection)().ToDictionary(Function(x) x.Pk_OfertaTurno)

        hash(0) = New InovarRecorrenteDAL.DAL.OfertaTurno()

        Return hash
    End Function

    ''' <summary>
    ''' Missing keys get blank TipoRegisto instances, and there is no automatic 0 entry.
    ''' </summary>
    Public Shared Function HashTipoRegisto(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.TipoRegisto)
        Dim hash = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.TipoRegisto.Schema).Where(InovarDal.DALIDENT.TipoRegisto.Columns.Pk_TipoRegisto).In(pks).ExecuteAsCollection(Of InovarDal.DALIDENT.TipoRegistoCollection)().ToDictionary(Function(x) x.Pk_TipoRegisto)

        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            hash(pk) = New InovarDal.DALIDENT.TipoRegisto()
        Next

        Return hash
    End Function

    ''' <summary>
    ''' Same contract as HashNivelEnsino: blanks for unmatched keys and a blank entry forced at key
    ''' 0.
    ''' </summary>
    Public Shared Function HashProfissao(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALMISI.Profissao_Misi)
        Dim hash = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.Profissao_Misi.Schema).Where(InovarDal.DALMISI.Profissao_Misi.Columns.Pk_ProfissaoMISI).In(pks).ExecuteAsCollection(Of InovarDal.DALMISI.Profissao_MisiCollection)().ToDictionary(Function(x) x.Pk_ProfissaoMISI)

        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            hash.Add(pk, New InovarDal.DALMISI.Profissao_Misi())
        Next

        hash(0) = New InovarDal.DALMISI.Profissao_Misi()

        Return hash
    End Function

    ''' <summary>
    ''' Same contract as HashNivelEnsino, for FormacaoAcademica_Misi.
    ''' </summary>
    Public Shared Function HashFormacaoAcademica(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALMISI.FormacaoAcademica_Misi)
        Dim hash = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.FormacaoAcademica_Misi.Schema).Where(InovarDal.DALMISI.FormacaoAcademica_Misi.Columns.Pk_FormacaoAcademicaMISI).In(pks).ExecuteAsCollection(Of InovarDal.DALMISI.FormacaoAcademica_MisiCollection)().ToDictionary(Function(x) x.Pk_FormacaoAcademicaMISI)

        For Each pk In pks.Where(Function(x) Not hash.ContainsKey(x))
            hash.Add(pk, New InovarDal.DALMISI.FormacaoAcademica_Misi())
        Next

        hash(0) = New InovarDal.DALMISI.FormacaoAcademica_Misi()

        Return hash
    End Function

    ''' <summary>
    ''' Returns only postal codes that were found, with no blanks for missing keys and no 0 entry.
    ''' </summary>
    Public Shared Function HashCodigoPostal(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALMISI.T_Codigos_Postai)
        Dim returnVal As New Dictionary(Of Integer, InovarDal.DALMISI.T_Codigos_Postai)

        ' An empty or Nothing input returns the empty dictionary without querying the database.
        If pks Is Nothing OrElse Not pks.Any() Then
            Return returnVal
        End If

        Dim codigoPostalDal As InovarDal.DALMISI.T_Codigos_Postai = Nothing
        Dim cpCol As InovarDal.DALMISI.T_Codigos_PostaiCollection = Nothing
        ' Duplicates are removed before splitting. One query runs per sublist the splitter returns
        ' for size 2000, which keeps each IN list bounded.
        For Each sublist In (New GLOBAL_.UtilService()).GetSplittedList(pks.Distinct(), 2000)
            cpCol = InovarDal.DALMISI.DB.Select().From(InovarDal.DALMISI.T_Codigos_Postai.Schema).
                Where(InovarDal.DALMISI.T_Codigos_Postai.Columns.Id).In(sublist).ExecuteAsCollection(Of InovarDal.DALMISI.T_Codigos_PostaiCollection)()

            For Each codigoPostalDal In cpCol
                ' Assignment by key rather than Add means a row returned again in a later batch
                ' overwrites instead of throwing.
                returnVal(codigoPostalDal.Id) = codigoPostalDal
            Next
        Next

        Return returnVal
    End Function

    ''' <summary>
    ''' Distinct is applied to the IN list. Only found rows plus a blank key 0 are returned;
    ''' unmatched keys are absent.
    ''' </summary>
    Public Shared Function HashMatrizCurricular(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.MatrizCurricular)
        Dim hash = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.MatrizCurricular.Schema).Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular).In(pks.Distinct()).ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.MatrizCurricularCollection)().ToDictionary(Function(x) x.Pk_MatrizCurricular)

        hash(0) = New InovarDal.DALENSINOBASICO.MatrizCurricular()

        Return hash
    End Function

    ''' <summary>
    ''' Same contract as HashMatrizCurricular, for MatrizModuloVocacional.
    ''' </summary>
    Public Shared Function HashMatrizModuloVocacional(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.MatrizModuloVocacional)
        Dim hash = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema).Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional).In(pks.Distinct()).ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.MatrizModuloVocacionalCollection)().ToDictionary(Function(x) x.Pk_MatrizModuloVocacional)

        hash(0) = New InovarDal.DALENSINOBASICO.MatrizModuloVocacional()

        Return hash
    End Function

    ''' <summary>
    ''' Keyed by Pk_TipoDisciplina, holding found rows plus a blank key 0 only.
    ''' </summary>
    Public Shared Function HashTipoDisciplinaSecundario(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.TipoDisciplinaSecundario)
        Dim hash = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.TipoDisciplinaSecundario.Schema).Where(InovarDal.DALENSINOBASICO.TipoDisciplinaSecundario.Columns.Pk_TipoDisciplina).In(pks.Distinct()).ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.TipoDisciplinaSecundarioCollection)().ToDictionary(Function(x) x.Pk_TipoDisciplina)

        hash(0) = New InovarDal.DALENSINOBASICO.TipoDisciplinaSecundario()

        Return hash
    End Function

#End Region

    ''' <summary>
    ''' Convenience overload that returns full names rather than short ones.
    ''' </summary>
    Public Shared Function HashNomesProfessores(pkProfessores As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Return HashNomesProfessores(pkProfessores, False)
    End Function

    ''' <summary>
    ''' Maps each teacher key to a name, defaulting to an empty string, so every requested key and 0
    ''' resolve even when no professor row matches.
    ''' </summary>
    Public Shared Function HashNomesProfessores(pkProfessores As IEnumerable(Of Integer), usaNomeReduzido As Boolean) As Dictionary(Of Integer, String)
        Dim types As New Dictionary(Of Integer, String)
        ' With no keys, returns an empty dictionary that also lacks the 0 entry.
        If Not pkProfessores.HasItems() Then
            Return types
        End If

        ' Pre-seeds every requested key plus 0 with an empty string. For input {5, 5, 9} the seed
        ' is {5: "", 9: "", 0: ""}.
        types = pkProfessores.Union({0}).Distinct().ToDictionary(Function(k) k, Function(v) "")

        Dim profDT As DataTable = Nothing
        ' Selects only the key, full-name and short-name columns into a DataTable, batched through
        ' the same splitter as HashCodigoPostal.
        For Each interval In (New GLOBAL_.UtilService()).GetSplittedList(pkProfessores.Distinct(), 2000)
            profDT = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.Professor.Columns.Pk_Professor, InovarDal.DALIDENT.Professor.Columns.Nome, InovarDal.DALIDENT.Professor.Columns.NomeReduzido).
                From(InovarDal.DALIDENT.Professor.Schema).
                Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor).In(interval).
                ExecuteDataSet().Tables(0)

            For Each r As DataRow In profDT.Rows
                ' Each returned row overwrites its seeded empty string. With usaNomeReduzido the
                ' short name is preferred, and the full name is the fallback.
                If usaNomeReduzido Then
                    types(DataRows.Try(r, InovarDal.DALIDENT.Professor.Columns.Pk_Professor, 0)) = DaNomeReduzido(DataRows.Try(r, InovarDal.DALIDENT.Professor.Columns.Nome, ""), DataRows.Try(r, InovarDal.DALIDENT.Professor.Columns.NomeReduzido, ""))
                Else
                    types(DataRows.Try(r, InovarDal.DALIDENT.Professor.Columns.Pk_Professor, 0)) = DataRows.Try(r, InovarDal.DALIDENT.Professor.Columns.Nome, "")
                End If
            Next
        Next

        Return types
    End Function

    ''' <summary>
    ''' Returns nomeReduzido unless it is Nothing or empty, otherwise nome. For ("Full Name", "")
    ''' the result is "Full Name"; for ("Full Name", "F. Name") it is "F. Name".
    ''' </summary>
    Public Shared Function DaNomeReduzido(nome As String, nomeReduzido As String) As String
        If Not String.IsNullOrEmpty(nomeReduzido) Then
            Return nomeReduzido
        End If

        Return nome
    End Function

End Class
End Namespace
