' Builds the lookup lists and dictionaries for the V3 mapping from two sources: reference tables
' read through DALMISI and DALIDENT, and fixed values written in code. Most lookups put a blank
' entry with Id 0 first, so a missing value still has something to match. The database readers
' turn text codes into integers with the private ToInt32 helper. ToInt32 returns -1 when a value
' won't parse, which is why callers test for values above zero. GetSituacoesDic gets every value
' it returns from GetIdSituacao, so editing that Select Case changes the dictionary too.
Imports DW
Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace BELVONO.V3
Friend Class DataMapper

    Friend Shared Function GetPaises() As List(Of V2.Entidades.D_Nacionalidade)
        ' Each column is aliased to a D_Nacionalidade property name, so ExecuteTypedList can fill
        ' the objects by name. Ordem isn't selected, so database rows keep its default value.
        Dim paises = DALMISI.DB.Select(DALMISI.Nacionalidade_Misi.Columns.Pk_NacionalidadeMISI & " IdNacionalidade",
                                       DALMISI.Nacionalidade_Misi.Columns.Nacionalidade & " Nacionalidade",
                                       DALMISI.Nacionalidade_Misi.Columns.Sigla & " Sigla").
                                       From(DALMISI.Nacionalidade_Misi.Schema).
                                       ExecuteTypedList(Of V2.Entidades.D_Nacionalidade)

        ' The blank entry goes at index 0, ahead of every database row, so it is always first in
        ' the list.
        paises.Insert(0, New V2.Entidades.D_Nacionalidade With {.IdNacionalidade = 0, .Nacionalidade = "", .Ordem = 0})

        Return paises
    End Function

    Friend Shared Function GetConcelhos() As List(Of V2.Entidades.D_Concelho)
        ' CodConc is cast to int twice, so the municipality code acts as both the id and the sort
        ' order. A code that isn't numeric would make the SQL cast fail rather than be skipped.
        Dim concelhos = DALMISI.DB.Select("Cast(" & DALMISI.Concelhos_Misi.Columns.CodConc & " as int) IdConcelho",
                                          DALMISI.Concelhos_Misi.Columns.Concelho & " Concelho",
                                          "Cast(" & DALMISI.Concelhos_Misi.Columns.CodConc & " as int) Ordem").
                                          From(DALMISI.Concelhos_Misi.Schema).
                                          ExecuteTypedList(Of V2.Entidades.D_Concelho)

        concelhos.Insert(0, New V2.Entidades.D_Concelho With {.IdConcelho = 0, .Concelho = "", .Ordem = 0})

        Return concelhos
    End Function

    Friend Shared Function GetFreguesias() As List(Of V2.Entidades.D_Freguesia)
        Dim lista As New List(Of V2.Entidades.D_Freguesia)

        ' Rows are read into a DataTable and mapped by hand, not by ExecuteTypedList, because the
        ' municipality id has to be derived from the parish code. No blank placeholder entry is
        ' added here.
        Dim dt = DALMISI.DB.Select(DALMISI.Freguesias_Misi.Columns.CodFreg,
                                   DALMISI.Freguesias_Misi.Columns.Freguesia).
                                   From(DALMISI.Freguesias_Misi.Schema).
                                   ExecuteDataSet.Tables(0)

        For Each dr As DataRow In dt.Rows
            Dim codFreg = dr.Try("CodFreg")
            Dim idFreg = ToInt32(codFreg)
            ' The municipality id is the first four characters of the parish code. For example,
            ' code "110601" gives idFreg 110601 and idConc 1106.
            Dim idConc = ToInt32(codFreg.SafeSubstring(0, 4))

            ' ToInt32 returns -1 for text that won't parse, so this test drops rows whose code, or
            ' whose four-character prefix, isn't a positive integer.
            If idFreg > 0 AndAlso idConc > 0 Then
                lista.Add(New V2.Entidades.D_Freguesia With {
                    .IdFreguesia = idFreg,
                    .Freguesia = dr.Try("Freguesia"),
                    .Ordem = idFreg,
                    .IdConcelho = idConc
                })
            End If
        Next

        Return lista
    End Function

    Friend Shared Function GetClassesProfissao() As Dictionary(Of String, V2.Entidades.D_ClasseProfissao)
        ' Distinct works on the whole selected row, so one profession code can still come back
        ' more than once if it joins to different class rows.
        Dim dt = DALMISI.DB.Select("Distinct " & DALMISI.Profissao_Misi.Columns.CodProf,
                                   DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao,
                                   DALMISI.ClasseProfissao_Misi.Columns.CodClasseProf).
                                   From(DALMISI.Profissao_Misi.Schema).
                                   InnerJoin(DALMISI.ClasseProfissao_Misi.Pk_ClasseProfissaoMISIColumn,
                                             DALMISI.Profissao_Misi.Classe_IdColumn).
                                   ExecuteDataSet.Tables(0)

        Dim dic As New Dictionary(Of String, V2.Entidades.D_ClasseProfissao)
        ' An empty profession code maps to the blank class, so a lookup with "" finds an entry
        ' instead of throwing KeyNotFoundException.
        dic("") = New V2.Entidades.D_ClasseProfissao With {.IdClasseProfissao = 0, .ClasseProfissao = "", .Ordem = 0}

        For Each dr As DataRow In dt.Rows
            Dim codProf = dr.Try("CodProf")
            Dim codClasseProf = ToInt32(dr.Try("CodClasseProf"))

            ' Rows with an empty profession code or a class that is 0 or not a number are skipped.
            If codProf = "" OrElse codClasseProf <= 0 Then Continue For

            ' Assigning by indexer means a later row with the same profession code overwrites the
            ' earlier one instead of raising a duplicate-key error.
            dic(codProf) = New V2.Entidades.D_ClasseProfissao With {
                .IdClasseProfissao = codClasseProf,
                .ClasseProfissao = dr.Try("Classe_Profissao"),
                .Ordem = codClasseProf}
        Next

        Return dic
    End Function

    Friend Shared Function GetEscolas() As Dictionary(Of String, V2.Entidades.D_Escola)
        ' IsNull turns a missing head-school foreign key into 0, and the bit cast then makes
        ' IsSede True for any non-zero key. The AndExpression…CloseExpression group wraps the two
        ' name checks in parentheses, next to the positive-code filter.
        Dim lista = DALIDENT.DB.Select("cast(" & DALIDENT.EscolasAgrupamento.Columns.CodigoEscola & " as int) IdEscola",
                                       DALIDENT.EscolasAgrupamento.Columns.NomeEscola & " Escola",
                                       "cast(IsNull(" & DALIDENT.EscolasAgrupamento.Columns.Fk_EscolaSede & ",0) as bit) IsSede").
                                       From(DALIDENT.EscolasAgrupamento.Schema).
                                       Where(DALIDENT.EscolasAgrupamento.Columns.CodigoEscola).IsGreaterThan(0).
                                       AndExpression(DALIDENT.EscolasAgrupamento.Columns.NomeEscola).IsNotNull.
                                       And(DALIDENT.EscolasAgrupamento.Columns.NomeEscola).IsNotEqualTo("").CloseExpression.
                                       ExecuteTypedList(Of V2.Entidades.D_Escola)
        Dim dic As New Dictionary(Of String, V2.Entidades.D_Escola)

        ' Schools are keyed by trimmed name, and only the first row of each name group is kept. So
        ' two schools with the same name, differing only in surrounding spaces, share one entry.
        For Each kvp In lista.GroupBy(Function(x) Trim(x.Escola)).ToDictionary(Function(x) x.Key, Function(z) z.First)
            Dim esc As V2.Entidades.D_Escola = Nothing

            ' For these five specific codes, the entry is swapped for the row with the paired
            ' code. That row is searched for across the whole list, not only within the same name
            ' group, but the dictionary key stays the original trimmed name.
            If kvp.Value.IdEscola = 171979 Then
                esc = lista.FirstOrDefault(Function(x) x.IdEscola = 340601)
            ElseIf kvp.Value.IdEscola = 171815 Then
                esc = lista.FirstOrDefault(Function(x) x.IdEscola = 402242)
            ElseIf kvp.Value.IdEscola = 121617 Then
                esc = lista.FirstOrDefault(Function(x) x.IdEscola = 346767)
            ElseIf kvp.Value.IdEscola = 171980 Then
                esc = lista.FirstOrDefault(Function(x) x.IdEscola = 400439)
            ElseIf kvp.Value.IdEscola = 172110 Then
                esc = lista.FirstOrDefault(Function(x) x.IdEscola = 403489)
            End If
            ' If the paired code isn't in the list, the group's own first row is kept, so every
            ' key always has a value.
            If esc Is Nothing Then esc = kvp.Value

            dic(kvp.Key) = esc
        Next

        Return dic
    End Function

    Friend Shared Function GetSituacoesDic() As Dictionary(Of RegistrationSituationEnum, Integer)
        Dim dic As New Dictionary(Of RegistrationSituationEnum, Integer)

        ' Every enum member gets a key. Members that GetIdSituacao doesn't list explicitly still
        ' appear, mapped to 0.
        For Each sit As RegistrationSituationEnum In [Enum].GetValues(GetType(RegistrationSituationEnum))
            dic(sit) = GetIdSituacao(sit)
        Next

        Return dic
    End Function

    Friend Shared Function GetIdSituacao(sit As RegistrationSituationEnum) As Integer
        ' Each listed situation maps to its own fixed integer code. The three grouped members and
        ' any unlisted value all return 0, so callers can't tell them apart by the result.
        Select Case sit
            Case RegistrationSituationEnum.Aprovado
                Return 10
            Case RegistrationSituationEnum.Suspenso
                Return 6
            Case RegistrationSituationEnum.Anulada
                Return 2
            Case RegistrationSituationEnum.ReprovadoPorFaltas
                Return 9
            Case RegistrationSituationEnum.Reprovado
                Return 7
            Case RegistrationSituationEnum.Conclusao
                Return 11
            Case RegistrationSituationEnum.TransferidoRegido
                Return 4
            Case RegistrationSituationEnum.Transferido
                Return 8
            Case RegistrationSituationEnum.Desistencia
                Return 1
            Case RegistrationSituationEnum.Matriculado
                Return 3
            Case RegistrationSituationEnum.TransferidoDuranteLetivo,
                 RegistrationSituationEnum.AnuladaInternato,
                 RegistrationSituationEnum.TrocaDeTurma
                Return 0
            Case Else
                Return 0
        End Select
    End Function

    Friend Shared Function GetAnosEscolares() As List(Of V2.Entidades.D_AnoEscolar)
        Dim anos As New List(Of V2.Entidades.D_AnoEscolar)
        anos.Add(New V2.Entidades.D_AnoEscolar With {.IdAnoEscolar = 0, .AnoEscolar = ""})
        ' Levels found in either the professional or the recurrent year sets are left out. Only
        ' the remaining levels are added, with their id, short name and display order.
        For Each level As LevelEnum In LevelEnum.All
            If LevelEnum.AnosProfissional.Concat(LevelEnum.AnosRecorrente).Contains(level) Then
                Continue For
            End If
            anos.Add(New V2.Entidades.D_AnoEscolar With {.IdAnoEscolar = level.ID, .AnoEscolar = level.NomeReduzido, .Ordem = level.OrdemDeVisualizacao})
        Next
        Return anos
    End Function

    Friend Shared Function GetMomentos() As List(Of V2.Entidades.D_Momento)
        Dim list As New List(Of V2.Entidades.D_Momento)

        list.Add(New V2.Entidades.D_Momento With {.IdMomento = 0, .Momento = "", .Ordem = 0})

        ' Inside the With initializer, .IdMomento reads the value set just before it in the same
        ' initializer, so each moment's Ordem equals its period ID.
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.P1.ID, .Momento = PeriodsEnum.P1.Description, .Sigla = "1ºP", .Ordem = .IdMomento})
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.P2.ID, .Momento = PeriodsEnum.P2.Description, .Sigla = "2ºP", .Ordem = .IdMomento})
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.P3.ID, .Momento = PeriodsEnum.P3.Description, .Sigla = "3ºP", .Ordem = .IdMomento})
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.Exame1.ID, .Momento = PeriodsEnum.Exame1.Description, .Sigla = "Exame", .Ordem = .IdMomento})
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.Exame2.ID, .Momento = PeriodsEnum.Exame2.Description, .Sigla = "Exame 2", .Ordem = .IdMomento})
        ' These last two moments take their Sigla from the enum's ToString, where the earlier ones
        ' use literal abbreviations.
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.FinalForaAS.ID, .Momento = PeriodsEnum.FinalForaAS.Description, .Sigla = PeriodsEnum.FinalForaAS.ToString, .Ordem = .IdMomento})
        list.Add(New V2.Entidades.D_Momento With {.IdMomento = PeriodsEnum.AnualNormal.ID, .Momento = PeriodsEnum.AnualNormal.Description, .Sigla = PeriodsEnum.AnualNormal.ToString, .Ordem = .IdMomento})

        Return list
    End Function

    Friend Shared Function GetTipoAvaliacoes() As List(Of V2.Entidades.D_Avaliacao)
        Dim lista As New List(Of V2.Entidades.D_Avaliacao)

        ' The 1–5 scale uses ids 1–5. It is positive from 3 and counts for teaching quality from
        ' 4. For example, i = 3 is positive but not quality.
        For i As Integer = 1 To 5
            lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = i, .Avaliacao = i.ToString, .Valor = i, .Ordem = i, .Positiva = (i > 2), .QualidadeEnsino = (i >= 4)})
        Next

        ' The 0–20 scale is shifted to ids 100–120 so it can't clash with the 1–5 ids. For
        ' example, grade 14 becomes id 114, positive (14 > 9) and quality (14 ≥ 4·3.5, reached at
        ' 14).
        For i As Integer = 0 To 20
            Dim id As Integer = 100 + i
            lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = id, .Avaliacao = i.ToString, .Valor = i, .Ordem = id, .Positiva = (i > 9), .QualidadeEnsino = (i >= 14)})
        Next

        ' The qualitative grades use ids 201–207. Their Valor puts them on the 1–5 scale, so pairs
        ' such as B/SB and MB/SMB share a value but keep separate ids.
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 201, .Avaliacao = "I", .Valor = 1, .Ordem = .IdAvaliacao, .Positiva = False, .QualidadeEnsino = False})
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 202, .Avaliacao = "NS", .Valor = 2, .Ordem = .IdAvaliacao, .Positiva = False, .QualidadeEnsino = False})
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 203, .Avaliacao = "S", .Valor = 3, .Ordem = .IdAvaliacao, .Positiva = True, .QualidadeEnsino = False})
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 204, .Avaliacao = "B", .Valor = 4, .Ordem = .IdAvaliacao, .Positiva = True, .QualidadeEnsino = True})
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 205, .Avaliacao = "SB", .Valor = 4, .Ordem = .IdAvaliacao, .Positiva = True, .QualidadeEnsino = True})
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 206, .Avaliacao = "MB", .Valor = 5, .Ordem = .IdAvaliacao, .Positiva = True, .QualidadeEnsino = True})
        lista.Add(New V2.Entidades.D_Avaliacao With {.IdAvaliacao = 207, .Avaliacao = "SMB", .Valor = 5, .Ordem = .IdAvaliacao, .Positiva = True, .QualidadeEnsino = True})

        Return lista
    End Function

    Friend Shared Function GetTipologias() As List(Of V2.Entidades.D_TipologiaEnsino)
        Dim lista = New List(Of V2.Entidades.D_TipologiaEnsino)

        ' A fixed list with ids 1–4. Unlike most other lookups it has no blank Id 0 entry, and
        ' Ordem is left at its default.
        lista.Add(New V2.Entidades.D_TipologiaEnsino With {.IdTipologiaEnsino = 1, .TipologiaEnsino = "Ensino Regular"})
        lista.Add(New V2.Entidades.D_TipologiaEnsino With {.IdTipologiaEnsino = 2, .TipologiaEnsino = "Ensino Profissional"})
        lista.Add(New V2.Entidades.D_TipologiaEnsino With {.IdTipologiaEnsino = 3, .TipologiaEnsino = "Curso de Educação e Formação"})
        lista.Add(New V2.Entidades.D_TipologiaEnsino With {.IdTipologiaEnsino = 4, .TipologiaEnsino = "Ensino Vocacional"})

        Return lista
    End Function

    Friend Shared Function GetNiveisEnsino() As List(Of V2.Entidades.D_NivelEnsino)
        Dim lista As New List(Of V2.Entidades.D_NivelEnsino)

        ' A fixed list of teaching levels, ids 1–5 in ascending order. It has no blank entry, and
        ' Ordem isn't set.
        lista.Add(New V2.Entidades.D_NivelEnsino With {.IdNivelEnsino = 1, .NivelEnsino = "Pré-Escolar"})
        lista.Add(New V2.Entidades.D_NivelEnsino With {.IdNivelEnsino = 2, .NivelEnsino = "1º Ciclo"})
        lista.Add(New V2.Entidades.D_NivelEnsino With {.IdNivelEnsino = 3, .NivelEnsino = "2º Ciclo"})
        lista.Add(New V2.Entidades.D_NivelEnsino With {.IdNivelEnsino = 4, .NivelEnsino = "3º Ciclo"})
        lista.Add(New V2.Entidades.D_NivelEnsino With {.IdNivelEnsino = 5, .NivelEnsino = "Secundário"})

        Return lista
    End Function

    Private Shared Function IsInt32(ByVal val As String) As Boolean
        Dim i32 As Int32 = 0

        ' Reports only whether the text parses as an Int32 and throws the parsed value away.
        If Int32.TryParse(val, i32) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Returns -1 for text that Int32.TryParse rejects, such as empty, non-numeric or out-of-range
    ''' text. A caller can't tell this apart from a real "-1", which is why callers accept only
    ''' values above zero.
    ''' </summary>
    Private Shared Function ToInt32(ByVal val As String) As Int32
        Dim i32 As Int32 = 0

        If Int32.TryParse(val, i32) Then
            Return i32
        Else
            Return -1
        End If
    End Function

End Class
End Namespace
