' Builds per-school-year lists of school years that may be grouped into blocks, for the regular
' and the vocational course sets, and stores their active flags. The year IDs are read from the
' classes of the school year. For the regular set they are mapped to display names, and for the
' vocational set to fixed labels. Each year is then matched with any stored restriction row, which
' yields a DTO holding that row's key and active flag. Save methods write a DTO back and return it
' carrying the stored key. The list methods filter those DTOs into active or inactive year IDs.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports SubSonic
Imports System.Data.SqlClient
Imports BriteRix
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Public Class ResticoesAnosBlocosService

    ''' <summary>
    ''' Read once in the constructor; when False, every vocational entry point returns an empty list
    ''' without querying.
    ''' </summary>
    Private ComProfissional As Boolean
    Sub New()

        ComProfissional = SubSistema.TemProfissional(False)
    End Sub

    ''' <summary>
    ''' One entry per class row of the given school year, so a year taught in several classes
    ''' appears several times; 0 is passed as the fallback value for the year column.
    ''' </summary>
    Private Function GetIDsTurmaCurrente(ByVal anoLectivo As Integer) As List(Of Integer)

        Dim listDictTurmasEE As New List(Of Integer)

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Fk_Ano).
                                  From(DALENSINOBASICO.Turma.Schema).
                                  Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                  ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dt.Rows
            listDictTurmasEE.Add(DataRows.Try(Of Integer)(dr, DALENSINOBASICO.Turma.Columns.Fk_Ano, 0))
        Next

        Return listDictTurmasEE
    End Function

    Private Function GetIDsTurmaCurrentePro(ByVal anoLectivo As Integer) As List(Of Integer)

        ' Without the vocational subsystem, no query is run and callers get an empty list, which
        ' empties every vocational result downstream.
        If Not ComProfissional Then

            Return New List(Of Integer)
        End If

        Dim listDictTurmasEE As New List(Of Integer)

        Dim dt As DataTable = BriteRix.DAL.DB.Select(DALENSINOBASICO.Turma.Columns.Fk_Ano).
                                  From(BriteRix.DAL.Turma.Schema).
                                  Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                  ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dt.Rows
            listDictTurmasEE.Add(DataRows.Try(Of Integer)(dr, BriteRix.DAL.Turma.Columns.Fk_Ano, 0))
        Next

        Return listDictTurmasEE
    End Function

    ''' <summary>
    ''' Keeps only names whose key is a year used by a class this school year and whose teaching
    ''' level is in the fixed list. Keys come from the name table's primary key, so ToDictionary
    ''' meets no duplicate keys even though the class list repeats years.
    ''' </summary>
    Function GetDicionarioAnosAnos(ByVal anoLetivo As Integer) As Dictionary(Of Integer, String)

        'obter lista de anos nos nomes de bloco
        Dim ColAnosTurmas As NomeAnoEscolarCollection = DALENSINOBASICO.DB.Select().
                             From(DALIDENT.NomeAnoEscolar.Schema).
                             Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).In(1, 2, 3, 4, 5, 6, 11, 12, 13, 14, 15, 16, 17, 23, 24, 25, 26, 28, 29, 30, 31, 32, 33, 34, 35, 43, 44). 'EF/EB/ES/EP
                             And(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(GetIDsTurmaCurrente(anoLetivo)).
                             ExecuteAsCollection(Of NomeAnoEscolarCollection)()

        Return ColAnosTurmas.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(y) y.NomeAbreviadoParaTurma)
    End Function

    ''' <summary>
    ''' Only year IDs 14, 15 and 16 are recognised, each with a fixed label; any other ID from the
    ''' classes is dropped. For example, classes with years {14, 16, 20} give {14: "10º Ano", 16:
    ''' "12º Ano"}.
    ''' </summary>
    Function GetDicionarioAnosAnosProfissional(ByVal anoLetivo As Integer) As Dictionary(Of Integer, String)

        'obter lista de anos nos nomes de bloco
        Dim lstColAnosTurmas As List(Of Integer) = GetIDsTurmaCurrentePro(anoLetivo)

        Dim dicResult As New Dictionary(Of Integer, String)
        If lstColAnosTurmas.Contains(14) = True Then
            dicResult(14) = "10º Ano"
        End If
        If lstColAnosTurmas.Contains(15) = True Then
            dicResult(15) = "11º Ano"
        End If
        If lstColAnosTurmas.Contains(16) = True Then
            dicResult(16) = "12º Ano"
        End If
        Return dicResult
    End Function

    ''' <summary>
    ''' Returns one DTO per year found by GetDicionarioAnosAnos, whether or not a restriction row is
    ''' stored for it.
    ''' </summary>
    Function GetDicAnoDTORestricoesBlocosAnos(ByVal anoLetivo As Integer) As Dictionary(Of Integer, DTORestricoesBlocosAnos)

        'carregar dicionario de anos
        Dim dicAnosBlocos = GetDicionarioAnosAnos(anoLetivo)

        Dim dicAnoBloco = New Dictionary(Of Integer, DALENSINOBASICO.RestricoesAnosReunio)

        'carregar todos os anos que podem ser bloco nos blocos:
        Dim lstAnos = dicAnosBlocos.Keys.ToList

        Dim DicDTORestricoes As New Dictionary(Of Integer, DTORestricoesBlocosAnos)
        Dim ColRestricoesDB As RestricoesAnosReunioCollection = DALENSINOBASICO.DB.Select().
                                                                 From(DALENSINOBASICO.RestricoesAnosReunio.Schema).
                                                                 Where(DALENSINOBASICO.RestricoesAnosReunio.Columns.Fk_AnoEscolar).In(lstAnos).
                                                                 ExecuteAsCollection(Of RestricoesAnosReunioCollection)()

        'Construir dic anos ativos = db
        For Each RestricaoDB In ColRestricoesDB
            ' Indexes the stored rows by year; if two rows share a year, the later one read
            ' overwrites the earlier.
            dicAnoBloco(RestricaoDB.Fk_AnoEscolar) = RestricaoDB
        Next

        'Obter dic DTO anos para registo de bloco
        For Each kvpAno In dicAnosBlocos

            Dim idAno = kvpAno.Key
            Dim strAnos = kvpAno.Value

            ' A stored row supplies its key and active flag. Otherwise the DTO gets key 0 and is
            ' active, so a year with no row counts as allowed in blocks. Example: years {5, 6},
            ' with only year 5 stored under key 12 and inactive, give (12, 5, name, False) and (0,
            ' 6, name, True).
            If dicAnoBloco.ContainsKey(idAno) Then
                Dim RestricaoDB = dicAnoBloco(idAno)

                DicDTORestricoes(idAno) = New DTORestricoesBlocosAnos(RestricaoDB.Pk_RestricoesAnosReunioes, RestricaoDB.Fk_AnoEscolar, kvpAno.Value, RestricaoDB.Ativa)
            Else

                DicDTORestricoes(idAno) = New DTORestricoesBlocosAnos(0, idAno, kvpAno.Value, True)
            End If

        Next

        Return DicDTORestricoes
    End Function

    ''' <summary>
    ''' Same construction as GetDicAnoDTORestricoesBlocosAnos, but over the vocational years 14–16
    ''' and the vocational restriction table.
    ''' </summary>
    Function GetDicAnoDTORestricoesBlocosAnosProfissional(ByVal anoLetivo As Integer) As Dictionary(Of Integer, DTORestricoesBlocosAnos)

        'carregar dicionario de anos
        Dim dicAnosBlocos = GetDicionarioAnosAnosProfissional(anoLetivo)

        Dim dicAnoBloco = New Dictionary(Of Integer, DALENSINOBASICO.RestricoesAnosReunioesProfissional)

        'carregar todos os anos que podem ser bloco nos blocos:
        Dim lstAnos = dicAnosBlocos.Keys.ToList

        Dim DicDTORestricoes As New Dictionary(Of Integer, DTORestricoesBlocosAnos)
        Dim ColRestricoesDB As RestricoesAnosReunioesProfissionalCollection = DALENSINOBASICO.DB.Select().
                                                                               From(DALENSINOBASICO.RestricoesAnosReunioesProfissional.Schema).
                                                                               Where(DALENSINOBASICO.RestricoesAnosReunioesProfissional.Columns.Fk_AnoEscolar).In(lstAnos).
                                                                               ExecuteAsCollection(Of RestricoesAnosReunioesProfissionalCollection)()

        'Construir dic anos ativos = db
        For Each RestricaoDB In ColRestricoesDB
            dicAnoBloco(RestricaoDB.Fk_AnoEscolar) = RestricaoDB
        Next

        'Obter dic DTO anos para registo de bloco
        For Each kvpAno In dicAnosBlocos

            Dim idAno = kvpAno.Key
            Dim strAnos = kvpAno.Value

            If dicAnoBloco.ContainsKey(idAno) Then
                Dim RestricaoDB = dicAnoBloco(idAno)

                DicDTORestricoes(idAno) = New DTORestricoesBlocosAnos(RestricaoDB.Pk_RestricoesAnosReunioesProfissional, RestricaoDB.Fk_AnoEscolar, kvpAno.Value, RestricaoDB.Ativa)
            Else

                DicDTORestricoes(idAno) = New DTORestricoesBlocosAnos(0, idAno, kvpAno.Value, True)
            End If

        Next

        Return DicDTORestricoes
    End Function

    ''' <summary>
    ''' The entity is created from the DTO key, so a key of 0 from a year with no stored row starts
    ''' a new record.
    ''' </summary>
    Function SaveRetricoesBlocosAno(ByVal d As DTORestricoesBlocosAnos) As DTORestricoesBlocosAnos

        Dim o As New DALENSINOBASICO.RestricoesAnosReunio(d.PK_RestricoesBlocosAnos)
        o.Fk_AnoEscolar = d.FK_Ano
        o.Ativa = d.Ativo

        ' Save runs only when the assigned year or flag changed the entity, so re-saving an
        ' unchanged DTO does no write.
        If o.IsDirty Then
            o.Save()
        End If
        ' Copies the stored key back into the DTO, so a DTO that began with key 0 updates the same
        ' row on its next save instead of adding another.
        d.PK_RestricoesBlocosAnos = o.Pk_RestricoesAnosReunioes

        Return d
    End Function

    ''' <summary>
    ''' Vocational counterpart of SaveRetricoesBlocosAno, writing to the vocational restriction
    ''' table and copying back its key.
    ''' </summary>
    Function SaveRetricoesBlocosAnoProfissional(ByVal d As DTORestricoesBlocosAnos) As DTORestricoesBlocosAnos

        Dim o As New DALENSINOBASICO.RestricoesAnosReunioesProfissional(d.PK_RestricoesBlocosAnos)
        o.Fk_AnoEscolar = d.FK_Ano
        o.Ativa = d.Ativo

        If o.IsDirty Then
            o.Save()
        End If
        d.PK_RestricoesBlocosAnos = o.Pk_RestricoesAnosReunioesProfissional

        Return d
    End Function

    ''' <summary>
    ''' Active years, including those with no stored row since they default to active. The
    ''' dictionary is keyed by year, so each year appears once before Distinct.
    ''' </summary>
    Function GetAnosIDAnosToBlocos(ByVal anoLetivo As Integer) As List(Of Integer)

        'obter dic DTO
        Dim dicDTos = GetDicAnoDTORestricoesBlocosAnos(anoLetivo)

        Dim lsResult As List(Of Integer) = (From d In dicDTos.Values
                                            Where d.Ativo).Distinct(Function(x) x.FK_Ano).ToList

        Return lsResult
    End Function


    ''' <summary>
    ''' Only years with a stored row marked inactive can appear here, because years without a row
    ''' default to active.
    ''' </summary>
    Function GetAnosNoIDAnosToBlocos(ByVal anoLetivo As Integer) As List(Of Integer)

        'obter dic DTO
        Dim dicDTos = GetDicAnoDTORestricoesBlocosAnos(anoLetivo)

        Dim lsResult As List(Of Integer) = (From d In dicDTos.Values
                                         Where d.Ativo = False).Distinct(Function(x) x.FK_Ano).ToList

        Return lsResult
    End Function

    Function GetAnosNoIDAnosToBlocosProfissional(ByVal anoLetivo As Integer) As List(Of Integer)

        ' Repeats the vocational check before building the DTOs.
        If Not ComProfissional Then

            Return New List(Of Integer)
        End If
        'obter dic DTO
        Dim dicDTos = GetDicAnoDTORestricoesBlocosAnosProfissional(anoLetivo)

        Dim lsResult As List(Of Integer) = (From d In dicDTos.Values
                                         Where d.Ativo = False).Distinct(Function(x) x.FK_Ano).ToList

        Return lsResult
    End Function

    Function GetAnosIDAnosToBlocosProfissional(ByVal anoLetivo As Integer) As List(Of Integer)

        If Not ComProfissional Then

            Return New List(Of Integer)
        End If
        'obter dic DTO
        Dim dicDTos = GetDicAnoDTORestricoesBlocosAnosProfissional(anoLetivo)

        Dim lsResult As List(Of Integer) = (From d In dicDTos.Values
                                         Where d.Ativo).Distinct(Function(x) x.FK_Ano).ToList

        Return lsResult
    End Function

    ''' <summary>
    ''' Splits the list into consecutive chunks of at most 2000 in input order. For example, 4500
    ''' items give chunks of 2000, 2000 and 500, and an empty list gives no chunks.
    ''' </summary>
    Private Function GetSplitList(ByVal ll As List(Of Integer)) As List(Of List(Of Integer))

        Dim lla As New List(Of List(Of Integer))
        Dim tmplst As New List(Of Integer)

        For i As Integer = 0 To ll.Count - 1

            tmplst.Add(ll(i))

            If tmplst.Count = 2000 Or i = ll.Count - 1 Then
                ' The chunk is copied before tmplst is cleared; adding tmplst itself would leave
                ' every stored chunk sharing one list that Clear empties.
                lla.Add(New List(Of Integer)(tmplst))
                tmplst.Clear()
            End If

        Next

        Return lla
    End Function
End Class
End Namespace
