' Builds lookup dictionaries that translate stored integer or letter codes into enums or display
' labels. It also loads keyed lookups with SubSonic queries: nationalities, professions,
' parish-to-municipality names, guardians, teachers, schools and discipline codes. It counts
' individual support summaries per discipline, teacher and group for one school year, querying the
' basic connection and, when present, the professional one. Every member is a shared function with
' no shared state, so they can be called in any order. Most loaders take a list of IDs and return
' a dictionary keyed by primary key.
Imports DW
Imports MilaLia.Core.Extensions.Collections.Dictionaries
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports BriteRix
Imports DALMISI = InovarDal.DALMISI
Imports DALIDENT = InovarDal.DALIDENT

Public Class LoaderHelpers

    ''' <summary>
    ''' Maps absence codes 1 to 5 to AbsenceTypeEnum in a new dictionary on each call, so callers
    ''' may change it freely. Any other code is not a key, so an indexer lookup with it throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Shared Function BuildTipoFalta() As Dictionary(Of Integer, AbsenceTypeEnum)
        Dim HashDW As Dictionary(Of Integer, AbsenceTypeEnum) = New Dictionary(Of Integer, AbsenceTypeEnum)
        HashDW(1) = AbsenceTypeEnum.Admitted
        HashDW(2) = AbsenceTypeEnum.Doctor
        HashDW(3) = AbsenceTypeEnum.Hours
        HashDW(4) = AbsenceTypeEnum.Unjustified
        HashDW(5) = AbsenceTypeEnum.Justified

        Return HashDW
    End Function


    ''' <summary>
    ''' The empty-string key lets a blank gender column resolve to None instead of failing. Keys use
    ''' the default case-sensitive comparer, so "m" or any other letter is not found.
    ''' </summary>
    Public Shared Function BuildGenero() As Dictionary(Of String, GenderEnum)
        Dim HashDW As Dictionary(Of String, GenderEnum) = New Dictionary(Of String, GenderEnum)
        HashDW("M") = GenderEnum.Male
        HashDW("F") = GenderEnum.Female
        HashDW("") = GenderEnum.None

        Return HashDW
    End Function

    Public Shared Function BuildSituacaoMatricula() As Dictionary(Of Integer, RegistrationSituationEnum)
        Dim HashDW As Dictionary(Of Integer, RegistrationSituationEnum) = New Dictionary(Of Integer, RegistrationSituationEnum)
        '1=Normal, 2=Reincidente, 3=Suspensa reingresso, 4=Condicional, 5=Reingresso, 6=Anulada, 7=Indeferido, 8=Pendente
        HashDW(1) = RegistrationSituationEnum.Sucesso
        ' Code 1 maps to Sucesso even though the list above calls it Normal; keep the enum members
        ' in line with the stored numbers rather than with that list.
        HashDW(2) = RegistrationSituationEnum.Repetir
        HashDW(3) = RegistrationSituationEnum.SuspensaReingresso
        HashDW(4) = RegistrationSituationEnum.Condicional
        HashDW(5) = RegistrationSituationEnum.Reingresso
        HashDW(6) = RegistrationSituationEnum.Anulada
        HashDW(7) = RegistrationSituationEnum.Indeferido
        HashDW(8) = RegistrationSituationEnum.Pendente
        ' Codes 9 to 11 go beyond the eight listed in the comment above.
        HashDW(9) = RegistrationSituationEnum.Abandono

        HashDW(10) = RegistrationSituationEnum.Mudanca_Ano_Escolar
        HashDW(11) = RegistrationSituationEnum.Descido_Retroativamente

        Return HashDW
    End Function

    ''' <summary>
    ''' Keys come from the LevelEnum IDs rather than literal numbers, so the labels stay matched to
    ''' those IDs whatever their values.
    ''' </summary>
    Public Shared Function BuildAnoEscolar() As Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of Integer, String)
        dic(LevelEnum.Y5.ID) = "5º"
        dic(LevelEnum.Y6.ID) = "6º"
        dic(LevelEnum.Y7.ID) = "7º"
        dic(LevelEnum.Y8.ID) = "8º"
        dic(LevelEnum.Y9.ID) = "9º"
        Return dic
    End Function

    ''' <summary>
    ''' Keys 4 and 11 are not mapped, so an indexer lookup with either throws.
    ''' </summary>
    Public Shared Function BuildFormacaoAcademica() As Dictionary(Of Integer, HabEnum)
        Dim h As New Dictionary(Of Integer, HabEnum)
        h(0) = HabEnum.EscAdm_1
        h(1) = HabEnum.EscAdm_2
        h(2) = HabEnum.EscAdm_3
        h(3) = HabEnum.EscAdm_4
        h(5) = HabEnum.EscCFrequencia_1
        h(6) = HabEnum.EscCFrequencia_2
        h(7) = HabEnum.EscCFrequencia_3
        h(8) = HabEnum.EscCFrequencia_4
        h(9) = HabEnum.EscCFrequencia_5
        h(10) = HabEnum.EscCFrequencia_6
        h(12) = HabEnum.Curso_Tecnico
        h(13) = HabEnum.Outro


        Return h
    End Function


    Public Shared Function GetNacionalidades() As Dictionary(Of Integer, String)
        Dim h = DALMISI.DB.Select(DALMISI.Nacionalidade_Misi.Columns.Pk_NacionalidadeMISI,
                                  DALMISI.Nacionalidade_Misi.Columns.Sigla) _
                          .From(DALMISI.Nacionalidade_Misi.Schema).ExecuteDataSet().Tables(0).ToDictionary()
        ' Key 0 is added after the load so a zero nationality reference resolves to a blank label.
        ' It also overwrites any loaded row that has key 0.
        h(0) = ""
        Return h
    End Function

    Public Shared Function GetProfissao(l As IEnumerable(Of Int32)) As Dictionary(Of Integer, Integer)
        Dim h As New Dictionary(Of Integer, Integer)

        ' Only professions whose key is in l are selected, and each maps to its CodProf. A null
        ' key or code becomes 0 through the Try default, so several null keys collapse onto entry
        ' 0.
        For Each row As DataRow In DALMISI.DB.Select(DALMISI.Profissao_Misi.Columns.Pk_ProfissaoMISI,
                                                     DALMISI.Profissao_Misi.Columns.CodProf) _
                                   .From(DALMISI.Profissao_Misi.Schema).Where(DALMISI.Profissao_Misi.Columns.Pk_ProfissaoMISI).In(l).ExecuteDataSet().Tables(0).Rows
            h(row.Try(DALMISI.Profissao_Misi.Columns.Pk_ProfissaoMISI, 0)) = row.Try(DALMISI.Profissao_Misi.Columns.CodProf, 0)
        Next

        Return h
    End Function

    Public Shared Function Get_ConcelhosPorFregesia(IDsFregesia As IEnumerable(Of Integer)) As Dictionary(Of String, String)
        ' Loads the parish records for the IDs, then resolves each parish code to its municipality
        ' name.
        Return Get_ConcelhosPorFregesia(GetFregesiasMisi(IDsFregesia))
    End Function

    ''' <summary>
    ''' The result is keyed by parish code string, not by parish ID. Each code's municipality code
    ''' is its first four characters, because Mid is 1-based: "110612" gives "1106". All
    ''' municipalities are fetched in one IN query.
    ''' </summary>
    Public Shared Function Get_ConcelhosPorFregesia(fregesias As Dictionary(Of Integer, DALMISI.Freguesias_Misi)) As Dictionary(Of String, String)

        Dim dicFregToConc As New Dictionary(Of String, String)
        ' Distinct is needed because two parish records can share a CodFreg, and the ToDictionary
        ' on the next line throws on duplicate keys.
        Dim codsFreg = fregesias.Values.Select(Function(x) x.CodFreg).Distinct
        Dim dicFrgCon = codsFreg.ToDictionary(Function(f) f, Function(c) Mid(c, 1, 4))
        Dim concelhos = New DALMISI.Concelhos_MisiCollection().Where(DALMISI.Concelhos_Misi.Columns.CodConc, SubSonic.Comparison.In, dicFrgCon.Values).OrderByAsc(DALMISI.Concelhos_Misi.Columns.Concelho).Load()
        ' ToDictionary throws if two loaded municipalities share a CodConc.
        Dim dicConc = concelhos.ToDictionary(Function(k) k.CodConc, Function(v) v)

        For Each c As String In dicFrgCon.Keys
            ' The fallback is a placeholder with an empty name, so a parish whose municipality
            ' code matches no row maps to "".
            Dim conc = dicConc.Try(dicFrgCon(c), New DALMISI.Concelhos_Misi With {.Concelho = ""}).Concelho
            dicFregToConc(c) = conc
        Next

        Return dicFregToConc
    End Function


    Public Shared Function GetFregesiasMisi(idsFregesia As IEnumerable(Of Int32)) As Dictionary(Of Integer, DALMISI.Freguesias_Misi)
        Dim HashF = EnsinoBasico.UtilService.HashFrequesia(idsFregesia)
        ' Key 0 is removed so a zero parish ID never reaches the municipality lookup. Remove does
        ' nothing when the key is absent.
        HashF.Remove(0)
        Return HashF
    End Function

    ''' <summary>
    ''' Splits a parish code by prefix. For "110612" it returns district "11", municipality "1106"
    ''' and the full code. A code shorter than four characters gives shorter parts instead of an
    ''' error.
    ''' </summary>
    Public Shared Function GetCodigsoDistritoConcelhoFregesia(codigoFregesia As String) As Tuple(Of String, String, String)
        Dim s = codigoFregesia
        Dim concelho = Mid(s, 1, 4)
        Dim distrito = Mid(s, 1, 2)

        Return Tuple.Create(distrito, concelho, s)
    End Function

    Public Shared Function Get_Concelhos(codigosConcelhos As IEnumerable(Of Int32)) As Dictionary(Of String, DALMISI.Concelhos_Misi)
        ' Filters by integer codes but keys the result by the loaded CodConc. It throws if two
        ' rows share a code.
        Dim load = New DALMISI.Concelhos_MisiCollection().Where(DALMISI.Concelhos_Misi.Columns.CodConc, SubSonic.Comparison.In, codigosConcelhos).OrderByAsc(DALMISI.Concelhos_Misi.Columns.Concelho).Load()
        Return load.ToDictionary(Function(k) k.CodConc, Function(v) v)
    End Function


    Public Shared Function GetDicEncarregadosDeEducacao(idsEncarregadosEducacao As IEnumerable(Of Int32)) As Dictionary(Of Integer, DALIDENT.EncarregadoEducacao)

        ' Guardians come from the identity data layer.
        Return EnsinoBasico.UtilService.HashEncEdc(idsEncarregadosEducacao)
    End Function

    Public Shared Function GetDicEncarregadosDeEducacaoProfissioanl(idsEncarregadosEducacao As IEnumerable(Of Int32)) As Dictionary(Of Integer, BriteRix.DAL.EncarregadoEducacao)

        ' Same as the method above, but returns the professional data layer's guardian type.
        Return EnsinoBasico.UtilService.HashEncEdcProfissional(idsEncarregadosEducacao)
    End Function

    Public Shared Function GetHashDisciplinas() As Dictionary(Of Integer, Integer)
        Dim h As New Dictionary(Of Integer, Integer)

        ' Each discipline is joined through its curricular matrices to the MISI discipline rows. A
        ' discipline in several matrices yields several rows, and the last row read wins for its
        ' key. Null values become 0.
        For Each row As DataRow In DB.Select(Disciplina.Columns.Pk_Disciplina,
                                             DisciplinaTurmaMISI.Columns.CodigoMISI) _
                                   .From(Disciplina.Schema) _
                                   .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                   .InnerJoin(DisciplinaTurmaMISI.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                   .ExecuteDataSet().Tables(0).Rows
            h(row.Try(Disciplina.Columns.Pk_Disciplina, 0)) = row.Try(DisciplinaTurmaMISI.Columns.CodigoMISI, 0)
        Next

        Return h
    End Function


    ''' <summary>
    ''' Ver por exemplo a povoação das médias
    ''' </summary>
    Public Shared Function GetNotaParaCompararPositiva(idNivel As Integer) As Double
        ' Returns 9.4 when idNivel is 5 and 2.0 for any other level.
        Dim ne = 2.0
        If idNivel = 5 Then ne = 9.4
        Return ne
    End Function

    Public Shared Function GetHashProfessores(lProfs As IEnumerable(Of Int32)) As Dictionary(Of Integer, String)
        Return EnsinoBasico.UtilService.HashNomesProfessores(lProfs)
    End Function


    Public Shared Function GetHashProfessoresNif(lProfs As IEnumerable(Of Int32)) As Dictionary(Of Integer, String)
        ' Loads whole Professor rows just to read NumeroContribuinte. The primary key keeps the
        ' keys unique.
        Dim p = DALIDENT.DB.Select.From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Pk_Professor).In(lProfs).ExecuteAsCollection(Of DALIDENT.ProfessorCollection)()
        Return p.ToDictionary(Function(k) k.Pk_Professor, Function(v) v.NumeroContribuinte)
    End Function

    Public Shared Function GetAulasDadasApoios(anoLetivo As Integer) As IEnumerable(Of LoaderHelperDataStructs.AulasApoio)
        Dim l As New List(Of LoaderHelperDataStructs.AulasApoio)
        Dim u As New GLOBAL_.UtilService

        ' SubSonic builds only the SELECT and FROM. The join, the date filter and the GROUP BY are
        ' added as raw text. The GROUP BY must name every non-aggregated selected column, which is
        ' why Pk_Disciplina is grouped as well as the name. SQLIsBetweenParam refers to parameters
        ' named inicio and fim, which must match the names passed below.
        Dim s = DB.Select("count(" & SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual & ") Total ",
                  Disciplina.Columns.NomeExtenso & " Disciplina ",
                  Disciplina.Columns.Pk_Disciplina & " Fk_Disciplina ",
                  SumarioApoioIndividual.Columns.Fk_Professor & " Fk_Professor ",
                  SumarioApoioIndividual.GrupoColumn.QualifiedName & " Grupo "
                  ) _
         .From(SumarioApoioIndividual.Schema).BuildSqlStatement & " join " & Tables.Disciplina & " on " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " = " & SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " " _
         & "where " & u.SQLIsBetweenParam(SumarioApoioIndividual.Columns.DataSumario, "inicio", "fim") _
         & " group by " & Disciplina.NomeExtensoColumn.QualifiedName & " , " & SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " , " & SumarioApoioIndividual.GrupoColumn.QualifiedName & " , " & Disciplina.Pk_DisciplinaColumn.QualifiedName

        ' The school year runs from 1 September of anoLetivo to 31 August of the next year: 2023
        ' gives 2023-09-01 to 2024-08-31. The query runs on the basic connection.
        Dim t = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, s, SQL.Parameter("inicio", New DateTime(anoLetivo, 9, 1)), SQL.Parameter("fim", New DateTime(anoLetivo + 1, 8, 31)))
        For Each row As DataRow In t.Rows
            l.Add(New LoaderHelperDataStructs.AulasApoio With {
                  .Total = row.Try("Total", 0),
                  .Disciplina = row.Try(Of String)("Disciplina", ""),
                  .FK_Disciplina = row.Try("Fk_Disciplina", 0),
                  .Fk_Professor = row.Try("Fk_Professor", 0),
                  .Grupo = row.Try(Of String)("Grupo", "")})
        Next

        Return l
    End Function

    Public Shared Function GetAulasDadasApoiosPro(anoLetivo As Integer) As IEnumerable(Of LoaderHelperDataStructs.AulasApoio)
        Dim l As New List(Of LoaderHelperDataStructs.AulasApoio)
        ' Returns an empty list without querying when SubSistema.TemProfissional(False) is false.
        If Not SubSistema.TemProfissional(False) Then Return New List(Of LoaderHelperDataStructs.AulasApoio)

        ' Support summaries are reached through FichaAlunoApoio rows that match on discipline,
        ' teacher and group. The year filter is the AnoLectivo column together with a date range
        ' on the summary.
        Dim u As New GLOBAL_.UtilService
        ' Count distinct is needed because the join on discipline, teacher and group can match one
        ' summary to several FichaAlunoApoio rows. A plain count would add one for each match.
        Dim s = DAL.DB.Select("count(distinct " & DAL.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual & ") Total ",
                  DAL.Disciplina.Columns.NomeExtenso & " Disciplina ",
                  DAL.Disciplina.Columns.Pk_Disciplina & " Fk_Disciplina ",
                  DAL.SumarioApoioIndividual.Columns.Fk_Professor & " Fk_Professor ",
                  DAL.SumarioApoioIndividual.GrupoColumn.QualifiedName & " Grupo "
                  ) _
         .From(DAL.FichaAlunoApoio.Schema).BuildSqlStatement & " join " & DAL.Tables.SumarioApoioIndividual & " on " & DAL.FichaAlunoApoio.Fk_DisciplinaColumn.QualifiedName & " = " & DAL.SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " and " & DAL.FichaAlunoApoio.Fk_ProfessorApoioColumn.QualifiedName & " = " & DAL.SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " and " & DAL.FichaAlunoApoio.GrupoColumn.QualifiedName & " = " & DAL.SumarioApoioIndividual.GrupoColumn.QualifiedName & " join " & DAL.Tables.Disciplina & " on " & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " = " & DAL.SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " where " & DAL.FichaAlunoApoio.Columns.AnoLectivo & " = @anoLetivo and " & u.SQLIsBetweenParam(DAL.SumarioApoioIndividual.DataSumarioColumn.QualifiedName, "inicio", "fim") _
         & " group by " & DAL.Disciplina.NomeExtensoColumn.QualifiedName & " , " & DAL.SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " , " & DAL.SumarioApoioIndividual.GrupoColumn.QualifiedName & " , " & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName

        ' Three parameters are passed because this query also filters on AnoLectivo = @anoLetivo.
        ' It runs on the professional connection with the same September-to-August range.
        Dim t = SQL.Q(ConnString.SubsonicProviderHelpers.Profissional, s, SQL.Parameter("anoLetivo", anoLetivo), SQL.Parameter("inicio", New DateTime(anoLetivo, 9, 1)), SQL.Parameter("fim", New DateTime(anoLetivo + 1, 8, 31)))
        For Each row As DataRow In t.Rows
            l.Add(New LoaderHelperDataStructs.AulasApoio With {
                  .Total = row.Try("Total", 0),
                  .Disciplina = row.Try(Of String)("Disciplina", ""),
                  .FK_Disciplina = row.Try("Fk_Disciplina", 0),
                  .Fk_Professor = row.Try("Fk_Professor", 0),
                  .Grupo = row.Try(Of String)("Grupo", "")})
        Next

        Return l
    End Function

    Public Shared Function GetHashEscolas(l As IEnumerable(Of Int32)) As Dictionary(Of Integer, String)
        Dim h As New Dictionary(Of Integer, String)

        For Each row As DataRow In DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento,
                                                      DALIDENT.EscolasAgrupamento.Columns.NomeEscola) _
                                   .From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(l).ExecuteDataSet().Tables(0).Rows
            ' A null school name becomes "". A null key becomes 0, so several such rows overwrite
            ' one another.
            h(row.Try(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, 0)) = row.Try(Of String)(DALIDENT.EscolasAgrupamento.Columns.NomeEscola, "")
        Next

        Return h
    End Function


End Class
