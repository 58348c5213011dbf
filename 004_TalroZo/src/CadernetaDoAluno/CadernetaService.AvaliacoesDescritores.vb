' Reads a student's monitoring records and the descriptor catalogue through the DB.Select query
' builder and reshapes the rows into DTOs. The two evaluation methods join monitoring rows to
' their daily entries. They then group the rows by month (1 to 12) and by descriptor into a nested
' dictionary: month, then descriptor, then that month's evaluation. Each evaluation carries its
' list of daily entries with day of month and a symbol looked up in the map from
' GetHashMapAvaliacoesSub. The descriptor fetchers join domain, content, descriptor and
' year-descriptor tables, filter by level, year name and one or several disciplines, and emit one
' DTO per distinct row. A settings reader returns the first PermicoesActividadesDia record, or a
' zeroed default when none exists.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs


Namespace CadernetaDoAluno
Partial Public Class CadernetaService


#Region "Avaliacoes"


    ''' <summary>
    ''' Returns a dictionary keyed by month that always has exactly the keys 1 to 12, even when the
    ''' student has no rows. A month with no records maps to an empty inner dictionary, so callers
    ''' can index any month without checking the key first.
    ''' </summary>
    Public Function GetAvaliacoesByAlunoAno(ByVal idNivel As Integer, ByVal idAluno As Integer, ByVal ano As Integer) As Dictionary(Of Integer, Dictionary(Of Integer, DtoAvaliacaoDoMes))

        Dim hAvaliacoes As New Dictionary(Of Integer, Dictionary(Of Integer, DtoAvaliacaoDoMes))
        ' The map is keyed by evaluation id and supplies the Sigla for both the daily entries and
        ' the month value.
        Dim hm = GetHashMapAvaliacoesSub(idNivel, ano)
        ' Sets (or overwrites) key 0 with empty strings, so an evaluation id of 0 resolves to an
        ' empty symbol instead of falling to the not-found branch.
        hm(0) = (New DtoAvaliacoesSubCategorias(0, 0, "", ""))


        ' The inner join yields one row per daily entry; monitoring rows without any daily entry
        ' are absent and never reach the grouping. Rows are filtered by school year and student
        ' only, so every descriptor the student has in that year appears.
        Dim dt = DB.Select(Monitorizacao.Columns.Mes, Monitorizacao.Columns.Fk_Descritor,
                 MonitorizacaoDium.Columns.Fk_Avaliacao,
                 Monitorizacao.Columns.Pk_Monitorizacao, MonitorizacaoDium.Columns.Data). _
                    From(Monitorizacao.Schema).
                    InnerJoin(MonitorizacaoDium.Fk_MonitorizacaoColumn, Monitorizacao.Pk_MonitorizacaoColumn).
                    Where(Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                    And(Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                    ExecuteDataSet().Tables(0)
        ' The loop below casts Data and Fk_Avaliacao directly to String and Integer, so those
        ' cells must not be DBNull by the time they are read.
        dt.UnNullify(False)

        ' The fixed range, not the months present in the data, drives the outer keys; a Mes value
        ' outside 1 to 12 is never selected.
        For mes = 1 To 12

            ' Builds a filter such as "Mes = 3" and copies the matching rows into a new table for
            ' this month.
            Dim dtSelect = GLOBAL_.UtilService.SelectToDT(dt, Monitorizacao.Columns.Mes & " = " & mes)
            ' Each distinct descriptor id in the month becomes one key of the inner dictionary.
            Dim lDescritores = dtSelect.Distinct(Of Integer)(Monitorizacao.Columns.Fk_Descritor)
            Dim hDescritorMes As New Dictionary(Of Integer, DtoAvaliacaoDoMes)
            For Each fkDescritor In lDescritores

                ' Every descriptor came from these same month rows, so this select returns at
                ' least one row.
                Dim dr = dtSelect.Select(Monitorizacao.Columns.Fk_Descritor & " = " & fkDescritor)
                Dim lDtoAvaliacoesDias As New List(Of DtoAvalicoesDias)
                ' Ends up holding the evaluation id of the last row visited, in the order
                ' DataTable.Select returns the rows.
                Dim fkAvaliacaoMes As Integer
                For Each r In dr
                    ' Kept as text and parsed by CDateMinha below; only the day-of-month part is
                    ' used.
                    Dim DataRegisto As String = r(MonitorizacaoDium.Columns.Data)
                    ' The month is read again per row with a default of 0, although the month
                    ' filter already fixes it.
                    Dim Mesr As Integer = r.Try(Monitorizacao.Columns.Mes, 0)
                    Dim fkAvaliacao As Integer = r(MonitorizacaoDium.Columns.Fk_Avaliacao)
                    ' Ids missing from the map get an empty symbol rather than throwing
                    ' KeyNotFoundException.
                    Dim strSiglaAv As String = If(hm.ContainsKey(fkAvaliacao), hm(fkAvaliacao).Sigla, "")
                    ' DatePart with DateInterval.Day keeps only the day; a record dated 14 March
                    ' becomes day 14 with Mesr 3.
                    lDtoAvaliacoesDias.Add(
                        New DtoAvalicoesDias(fkAvaliacao, DateAndTime.DatePart(DateInterval.Day,
                        GLOBAL_.UtilService.CDateMinha(DataRegisto)), Mesr, strSiglaAv))
                    ' Overwritten on every row, so the month-level evaluation is the last daily
                    ' entry. For example, daily ids 5, 7, 7 give month id 7.
                    fkAvaliacaoMes = fkAvaliacao
                Next

                Dim dtoAvaliacaoMes As New DtoAvaliacaoDoMes
                dtoAvaliacaoMes.IdAvalicaoMes = fkAvaliacaoMes
                ' Id 0 or an id absent from the map yields an empty symbol; the ContainsKey check
                ' guards the indexer.
                dtoAvaliacaoMes.SiglaAvaliacaoMes = If(fkAvaliacaoMes = 0 OrElse Not hm.ContainsKey(fkAvaliacaoMes), "", hm(fkAvaliacaoMes).Sigla)
                dtoAvaliacaoMes.ListDtosAvaliacaoDias = lDtoAvaliacoesDias
                ' Assigning by key, not calling Add, means a repeated descriptor would replace the
                ' earlier entry instead of throwing.
                hDescritorMes(fkDescritor) = dtoAvaliacaoMes
            Next
            ' Stored even when empty, which keeps the twelve-key guarantee described above.
            hAvaliacoes(mes) = hDescritorMes

        Next

        Return hAvaliacoes
    End Function


#End Region


#Region "Documentos"


    ''' <summary>
    ''' Same grouping as GetAvaliacoesByAlunoAno, with rows filtered by descriptor, student and
    ''' school year. Each month's inner dictionary holds at most the key idDescritor.
    ''' </summary>
    Public Function GetAvaliacoesByAlunoAnoIDDescritor(ByVal idNivel As Integer, ByVal idAluno As Integer, ByVal ano As Integer, ByVal idDescritor As Integer) As Dictionary(Of Integer, Dictionary(Of Integer, DtoAvaliacaoDoMes))

        Dim hAvaliacoes As New Dictionary(Of Integer, Dictionary(Of Integer, DtoAvaliacaoDoMes))
        ' Key 0 is forced to an empty-symbol entry here as well, for the same lookups as in
        ' GetAvaliacoesByAlunoAno.
        Dim hm = GetHashMapAvaliacoesSub(idNivel, ano)
        hm(0) = (New DtoAvaliacoesSubCategorias(0, 0, "", ""))
        ' The only difference from GetAvaliacoesByAlunoAno is the extra Fk_Descritor condition;
        ' the join still drops monitoring rows that have no daily entries.
        Dim dt = DB.Select(Monitorizacao.Columns.Mes, Monitorizacao.Columns.Fk_Descritor,
                      MonitorizacaoDium.Columns.Fk_Avaliacao,
                     Monitorizacao.Columns.Pk_Monitorizacao, MonitorizacaoDium.Columns.Data). _
                         From(Monitorizacao.Schema).
                         InnerJoin(MonitorizacaoDium.Fk_MonitorizacaoColumn, Monitorizacao.Pk_MonitorizacaoColumn).
                         Where(Monitorizacao.Columns.Fk_Descritor).IsEqualTo(idDescritor).
                         And(Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                         And(Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                         ExecuteDataSet().Tables(0)
        dt.UnNullify(False)

        ' The grouping duplicates GetAvaliacoesByAlunoAno line for line: twelve month keys, last
        ' row's id as the month value, empty symbols for 0 or unknown ids.
        For mes = 1 To 12

            Dim dtSelect = GLOBAL_.UtilService.SelectToDT(dt, Monitorizacao.Columns.Mes & " = " & mes)
            Dim lDescritores = dtSelect.Distinct(Of Integer)(Monitorizacao.Columns.Fk_Descritor)
            Dim hDescritorMes As New Dictionary(Of Integer, DtoAvaliacaoDoMes)
            For Each fkDescritor In lDescritores

                Dim dr = dtSelect.Select(Monitorizacao.Columns.Fk_Descritor & " = " & fkDescritor)
                Dim lDtoAvaliacoesDias As New List(Of DtoAvalicoesDias)
                Dim fkAvaliacaoMes As Integer
                For Each r In dr
                    Dim DataRegisto As String = r(MonitorizacaoDium.Columns.Data)
                    Dim Mesr As Integer = r.Try(Monitorizacao.Columns.Mes, 0)
                    Dim fkAvaliacao As Integer = r(MonitorizacaoDium.Columns.Fk_Avaliacao)
                    Dim strSiglaAv As String = If(hm.ContainsKey(fkAvaliacao), hm(fkAvaliacao).Sigla, "")
                    lDtoAvaliacoesDias.Add(
                        New DtoAvalicoesDias(fkAvaliacao, DateAndTime.DatePart(DateInterval.Day,
                        GLOBAL_.UtilService.CDateMinha(DataRegisto)), Mesr, strSiglaAv))
                    fkAvaliacaoMes = fkAvaliacao
                Next

                Dim dtoAvaliacaoMes As New DtoAvaliacaoDoMes
                dtoAvaliacaoMes.IdAvalicaoMes = fkAvaliacaoMes
                dtoAvaliacaoMes.SiglaAvaliacaoMes = If(fkAvaliacaoMes = 0 OrElse Not hm.ContainsKey(fkAvaliacaoMes), "", hm(fkAvaliacaoMes).Sigla)
                dtoAvaliacaoMes.ListDtosAvaliacaoDias = lDtoAvaliacoesDias
                hDescritorMes(fkDescritor) = dtoAvaliacaoMes
            Next
            hAvaliacoes(mes) = hDescritorMes

        Next

        Return hAvaliacoes
    End Function

#End Region

#Region "Documentos"


    ''' <summary>
    ''' Reads one PermicoesActividadesDia record without any filter, so the result does not depend
    ''' on a school or caller.
    ''' </summary>
    Public Function GetPermicionToSchoolInSaturday() As DtoPermicoesHorarios
        Dim dal = DB.Select().From(PermicoesActividadesDia.Schema).ExecuteSingle(Of PermicoesActividadesDia)()
        Dim util = New GLOBAL_.UtilService()

        ' With no stored record, the caller receives id 0, Saturday activities False and school 0.
        If dal Is Nothing Then
            Return New DtoPermicoesHorarios(0, False, 0)
        End If

        ' Each field goes through TryGetValue with a fallback of 0 or False, matching the defaults
        ' of the empty case above.
        Return (New DtoPermicoesHorarios(
                                util.TryGetValue(Of Integer)(dal.Pk_PermicoesActividadesDias, 0),
                                util.TryGetValue(Of Boolean)(dal.TemActividadesAoSabado, False),
                                util.TryGetValue(Of Integer)(dal.Fk_Escola, 0)
                                ))
    End Function

    ''' <summary>
    ''' Returns one DTO per distinct combination of domain, content, descriptor id and description
    ''' for the given level, year name and single discipline.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplina(ByVal idNivel As Integer, ByVal idDisciplina As Integer, ByVal ano As Integer, ByVal idAno As Integer, ByVal isPre As Boolean) As List(Of DtoDescritoresPorNivelDisciplina)
        Dim lstDescritores As New List(Of DtoDescritoresPorNivelDisciplina)
        Dim util = New GLOBAL_.UtilService()
        ' For the pre-school case the year-name filter is forced to 1, whatever idAno the caller
        ' passed.
        If isPre = True Then
            idAno = 1
        End If
        ' DISTINCT is prefixed to the first column so duplicates from the year-descriptor join
        ' collapse. The description is aliased as Descritor, which the row loop reads by that
        ' name.
        Dim dt = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Descritore.Columns.Pk_Descritor,
                                 Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                ). _
                From(Dominio.Schema). _
                InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn). _
                InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn). _
                InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn). _
                And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel). _
                And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno). _
                And(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina). _
                ExecuteDataSet().Tables(0)

        ' The discipline id comes from the parameter, not the row, since every row already matches
        ' it. Pk_Dominio is passed in two argument positions, and the fixed text arguments are
        ' empty strings.
        For Each r As DataRow In dt.Rows

            ' Missing numeric cells fall back to 0 through r.Try.
            lstDescritores.Add(
                New DtoDescritoresPorNivelDisciplina(
                    r.Try(Descritore.Columns.Pk_Descritor, 0),
                    idNivel,
                    idDisciplina,
                    r.Try(Conteudo.Columns.Pk_Conteudo, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    "",
                    r.Try("Descritor"),
                    "",
                    "",
                    ""
                )
                )
        Next

        Return lstDescritores
    End Function

    ''' <summary>
    ''' No discipline filter and no pre-school override: every discipline of the level is returned,
    ''' so Fk_Disciplina is selected and read from each row.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplinasCurso(ByVal idNivel As Integer, ByVal ano As Integer, ByVal idAno As Integer) As List(Of DtoDescritoresPorNivelDisciplina)
        Dim lstDescritores As New List(Of DtoDescritoresPorNivelDisciplina)
        Dim util = New GLOBAL_.UtilService()

        ' Adding Fk_Disciplina to the DISTINCT list means the same descriptor under two
        ' disciplines yields two rows.
        Dim dt = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Descritore.Columns.Pk_Descritor,
                                 Descritore.DescricaoColumn.QualifiedName & " AS Descritor ", Dominio.Columns.Fk_Disciplina
                ). _
                From(Dominio.Schema). _
                InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn). _
                InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn). _
                InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn). _
                And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel). _
                And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno). _
                ExecuteDataSet().Tables(0)

        For Each r As DataRow In dt.Rows

            ' Argument layout matches the single-discipline method except that the discipline id
            ' is read per row, defaulting to 0.
            lstDescritores.Add(
                New DtoDescritoresPorNivelDisciplina(
                    r.Try(Descritore.Columns.Pk_Descritor, 0),
                    idNivel,
                    r.Try(Dominio.Columns.Fk_Disciplina, 0),
                    r.Try(Conteudo.Columns.Pk_Conteudo, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    "",
                    r.Try("Descritor"),
                    "",
                    "",
                    ""
                )
                )
        Next

        Return lstDescritores
    End Function

    ''' <summary>
    ''' Multi-discipline variant: disciplines are matched with an IN list, and isPre forces the year
    ''' name to 1 as in the single-discipline methods.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplinasNew(ByVal idNivel As Integer, ByVal idAno As Integer, lDisciplinas As List(Of Integer), ByVal isPre As Boolean) As List(Of DtoDescritoresPorNivelDisciplina)
        Dim lstDescritores As New List(Of DtoDescritoresPorNivelDisciplina)
        Dim util = New GLOBAL_.UtilService()
        If isPre = True Then
            idAno = 1
        End If

        ' The discipline column is aliased PK_Disciplina, and the row loop reads it back by that
        ' alias; renaming one requires renaming the other.
        Dim dt = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Dominio.Columns.Fk_Disciplina & " AS PK_Disciplina", Descritore.Columns.Pk_Descritor,
                                 Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                ). _
                From(Dominio.Schema). _
                InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn). _
                InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn). _
                InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn). _
               And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel). _
                And(Dominio.Columns.Fk_Disciplina).In(lDisciplinas). _
                And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno). _
                ExecuteDataSet().Tables(0)

        ' Each row becomes one DTO, with its discipline taken from the row rather than from the
        ' list.
        For Each r As DataRow In dt.Rows

            lstDescritores.Add(
                New DtoDescritoresPorNivelDisciplina(
                    r.Try(Descritore.Columns.Pk_Descritor, 0),
                    idNivel,
                    r.Try("PK_Disciplina", 0),
                    r.Try(Conteudo.Columns.Pk_Conteudo, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    "",
                    r.Try("Descritor"),
                    "",
                    "",
                    ""
                )
                )
        Next

        Return lstDescritores
    End Function

    ''' <summary>
    ''' Same query, pre-school override and row mapping as
    ''' FetchListOfDtoDescritoresPorNivelDisciplina.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplinaNew(ByVal idNivel As Integer, ByVal idDisciplina As Integer, ByVal ano As Integer, ByVal idAno As Integer, ByVal isPre As Boolean) As List(Of DtoDescritoresPorNivelDisciplina)
        Dim lstDescritores As New List(Of DtoDescritoresPorNivelDisciplina)
        Dim util = New GLOBAL_.UtilService()
        If isPre = True Then
            idAno = 1
        End If

        Dim dt = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Descritore.Columns.Pk_Descritor,
                                 Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                ). _
                From(Dominio.Schema). _
                InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn). _
                InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn). _
                InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn). _
                And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel). _
                And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno). _
                And(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina). _
                ExecuteDataSet().Tables(0)

        ' The discipline id is again taken from the parameter, because the query filters on it.
        For Each r As DataRow In dt.Rows

            lstDescritores.Add(
                New DtoDescritoresPorNivelDisciplina(
                    r.Try(Descritore.Columns.Pk_Descritor, 0),
                    idNivel,
                    idDisciplina,
                    r.Try(Conteudo.Columns.Pk_Conteudo, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    "",
                    r.Try("Descritor"),
                    "",
                    "",
                    ""
                )
                )
        Next

        Return lstDescritores
    End Function

    ''' <summary>
    ''' Overload without isPre: idAno is always used as given, with no override to 1.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplinasNew(ByVal idNivel As Integer, ByVal idAno As Integer, lDisciplinas As List(Of Integer)) As List(Of DtoDescritoresPorNivelDisciplina)
        Dim lstDescritores As New List(Of DtoDescritoresPorNivelDisciplina)
        Dim util = New GLOBAL_.UtilService()
        ' Same IN-list query and PK_Disciplina alias as the overload that takes isPre.
        Dim dt = DB.Select(" DISTINCT " & Dominio.Columns.Pk_Dominio, Conteudo.Columns.Pk_Conteudo, Dominio.Columns.Fk_Disciplina & " AS PK_Disciplina", Descritore.Columns.Pk_Descritor,
                                 Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                ). _
                From(Dominio.Schema). _
                InnerJoin(Conteudo.Fk_DominioColumn, Dominio.Pk_DominioColumn). _
                InnerJoin(Descritore.Fk_ConteudoColumn, Conteudo.Pk_ConteudoColumn). _
                InnerJoin(AnosDescritore.Fk_DescritivoColumn, Descritore.Pk_DescritorColumn). _
               And(Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel). _
                And(Dominio.Columns.Fk_Disciplina).In(lDisciplinas). _
                And(AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno). _
                ExecuteDataSet().Tables(0)

        ' Mapping is identical to the isPre overload, with discipline read from the aliased column
        ' and 0 on a missing value.
        For Each r As DataRow In dt.Rows

            lstDescritores.Add(
                New DtoDescritoresPorNivelDisciplina(
                    r.Try(Descritore.Columns.Pk_Descritor, 0),
                    idNivel,
                    r.Try("PK_Disciplina", 0),
                    r.Try(Conteudo.Columns.Pk_Conteudo, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    r.Try(Dominio.Columns.Pk_Dominio, 0),
                    "",
                    r.Try("Descritor"),
                    "",
                    "",
                    ""
                )
                )
        Next

        Return lstDescritores
    End Function

#End Region

End Class
End Namespace
