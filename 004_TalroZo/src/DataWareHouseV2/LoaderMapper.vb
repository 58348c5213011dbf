Imports System.Data
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports Newtonsoft.Json

Namespace DataWareHouseV2
    ''' <summary>
    ''' Maps stored codes to warehouse enums and caches lookup tables. Each table is read on first
    ''' use and kept for the instance's lifetime.
    ''' </summary>
    Class LoaderMapper

        ''' <summary>
        ''' LoaderMapper turns codes read from the source databases into warehouse values. It works
        ''' in two ways: shared Select Case translators that keep no state, and instance lookups.
        ''' Each instance lookup pairs a private dictionary field that starts as Nothing with a
        ''' private getter that fills it on its first call, and a public Get method that looks a key
        ''' up in it with a fallback value. One instance should therefore be reused across many
        ''' rows, so each table is queried once rather than once per lookup. DadosProfessor is the
        ''' row shape that the teacher query is read into and the fallback for teachers that are not
        ''' found.
        ''' </summary>
        Private _disciplinas As Dictionary(Of Integer, Integer) = Nothing
        Private Function GetDisciplinas() As Dictionary(Of Integer, Integer)
            ' Only Nothing triggers a load, so an empty dictionary from the helper is still cached
            ' and not fetched again.
            If _disciplinas IsNot Nothing Then Return _disciplinas
            _disciplinas = LoaderHelpers.GetHashDisciplinas()
            Return _disciplinas

        End Function

        ''' <summary>
        ''' Unknown ids return 0.
        ''' </summary>
        Public Function GetDisciplina(id As Integer) As Integer
            Dim result = 0
            ' TryGetValue overwrites result with the default 0 when the key is missing, so an
            ' unknown id such as 99 ends up returning the 0 set above.
            GetDisciplinas.TryGetValue(id, result)
            Return result
        End Function

        Private _escolas As Dictionary(Of Integer, String) = Nothing
        Private Function GetEscolas() As Dictionary(Of Integer, String)
            If _escolas IsNot Nothing Then Return _escolas

            ' Reads every school row with no filter, taking only the id and name columns.
            ' Tables(0) is the single result set of the query.
            Dim table As DataTable = GalmelioDal.DALIDENT.DB.Select(
                    EscolasAgrupamento.Columns.Pk_EscolaAgrupamento,
                    EscolasAgrupamento.Columns.NomeEscola).
                From(EscolasAgrupamento.Schema).
                ExecuteDataSet.Tables(0)

            ' The key column is read as Integer and the value column as String, which matches the
            ' field's dictionary type.
            _escolas = table.ToDictionary(Of Integer, String)(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.NomeEscola)

            Return _escolas
        End Function

        ''' <summary>
        ''' Unknown ids return an empty string.
        ''' </summary>
        Public Function GetEscola(id As Integer) As String
            Return GetEscolas.Try(id, "")
        End Function

        ''' <summary>
        ''' Unknown codes fall back to NJ, the same as code 1.
        ''' </summary>
        Public Shared Function GetTipoFalta(id As Integer) As DW.AbsenceTypeEnum
            ' There is no Case Else, so any unmatched id drops through to the final Return. For
            ' example, 0 and 6 both give NJ.
            Select Case id
                Case 1 : Return DW.AbsenceTypeEnum.NJ
                Case 2 : Return DW.AbsenceTypeEnum.F
                Case 3 : Return DW.AbsenceTypeEnum.M
                Case 4 : Return DW.AbsenceTypeEnum.D
                Case 5 : Return DW.AbsenceTypeEnum.O
            End Select
            Return DW.AbsenceTypeEnum.NJ
        End Function

        ''' <summary>
        ''' The match is case-sensitive, so "m", "" or Nothing give NotSet.
        ''' </summary>
        Public Shared Function GetGenero(value As String) As DW.GenderEnum
            Select Case value
                Case "M" : Return DW.GenderEnum.M
                Case "F" : Return DW.GenderEnum.F
            End Select
            Return DW.GenderEnum.NotSet
        End Function
        ''' <summary>
        ''' Unknown codes fall back to Matriculado, the same as code 1.
        ''' </summary>
        Public Shared Function GetSituacaoMatricula(id As Integer) As DW.RegistrationSituationEnum
            ' Unmatched codes fall through, so 12 comes back as Matriculado and cannot be told
            ' apart from a real code 1.
            Select Case id
                Case 1 : Return DW.RegistrationSituationEnum.Matriculado
                Case 2 : Return DW.RegistrationSituationEnum.Anulado
                Case 3 : Return DW.RegistrationSituationEnum.TR
                Case 4 : Return DW.RegistrationSituationEnum.FAC
                Case 5 : Return DW.RegistrationSituationEnum.Apuramento
                Case 6 : Return DW.RegistrationSituationEnum.PedidoAnulacao
                Case 7 : Return DW.RegistrationSituationEnum.IE
                Case 8 : Return DW.RegistrationSituationEnum.Reclassificado
                Case 9 : Return DW.RegistrationSituationEnum.NaoReclassificado
                Case 10 : Return DW.RegistrationSituationEnum.RATransferencia
                Case 11 : Return DW.RegistrationSituationEnum.ETransferencia
            End Select
            Return DW.RegistrationSituationEnum.Matriculado
        End Function

        ''' <summary>
        ''' Codes 4 and 11 are not listed and, like any unknown code, give NDA.
        ''' </summary>
        Public Shared Function GetFormacaoAcademica(id As Integer) As DW.HabEnum
            ' Unlike the other translators, 0 is an explicit code here (NS) rather than a
            ' fallback. For example, 11 falls through to NDA, the same as 13.
            Select Case id
                Case 0 : Return DW.HabEnum.NS
                Case 1 : Return DW.HabEnum.SuperiorDoutouramento
                Case 2 : Return DW.HabEnum.SuperiorMestrado
                Case 3 : Return DW.HabEnum.Superior
                Case 5 : Return DW.HabEnum.BacharelatoNaoDefinido
                Case 6 : Return DW.HabEnum.Licenciatura
                Case 7 : Return DW.HabEnum.CET
                Case 8 : Return DW.HabEnum.ADNP
                Case 9 : Return DW.HabEnum.BacharelatoSecundario
                Case 10 : Return DW.HabEnum.Ensino12
                Case 12 : Return DW.HabEnum.NA
                Case 13 : Return DW.HabEnum.NDA
            End Select
            Return DW.HabEnum.NDA
        End Function

        Private _alineas As Dictionary(Of Integer, String) = Nothing
        ''' <summary>
        ''' The cache is filled for the anoLetivo of the first call. Later calls get that year's
        ''' values whatever year they pass.
        ''' </summary>
        Private Function GetAlineas(anoLetivo As Integer) As Dictionary(Of Integer, String)
            ' Keys are alinea primary keys loaded for one year only. So after a first call with
            ' one year, GetAlinea for an id that exists only in another year returns "" instead of
            ' that year's value.
            If _alineas IsNot Nothing Then Return _alineas

            Dim table As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select(
                    TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea,
                    TabelaAvaliacaoAlinea.Columns.Valor).
                From(TabelaAvaliacaoAlinea.Schema).
                Where(TabelaAvaliacaoAlinea.Columns.AnoLectivoAlinea).IsEqualTo(anoLetivo).
                ExecuteDataSet.Tables(0)

            _alineas = table.ToDictionary(Of Integer, String)(TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea, TabelaAvaliacaoAlinea.Columns.Valor)

            Return _alineas
        End Function

        Public Function GetAlinea(idAlinea As Integer, anoLetivo As Integer) As String
            ' anoLetivo is passed on each call but only the first call's value shapes the cached
            ' table.
            Return GetAlineas(anoLetivo).Try(idAlinea, "")
        End Function

        Private _gruposOpcao As Dictionary(Of Integer, String) = Nothing
        Private Function GetGruposOpcao() As Dictionary(Of Integer, String)
            If _gruposOpcao IsNot Nothing Then Return _gruposOpcao

            ' Option groups come from the DALMISI connection, while schools and teachers come from
            ' DALIDENT, so each lookup depends on its own database being reachable.
            Dim table As DataTable = GalmelioDal.DALMISI.DB.Select(
                    GrupoOpcaoDisciplinar.Columns.Pk_GrupoOpcaoDisciplinar,
                    GrupoOpcaoDisciplinar.Columns.Designacao).
                From(GrupoOpcaoDisciplinar.Schema).
                ExecuteDataSet.Tables(0)

            _gruposOpcao = table.ToDictionary(Of Integer, String)(GrupoOpcaoDisciplinar.Columns.Pk_GrupoOpcaoDisciplinar, GrupoOpcaoDisciplinar.Columns.Designacao)

            Return _gruposOpcao
        End Function

        Public Function GetGrupoDescricao(idGrupo As Integer) As String
            Return GetGruposOpcao.Try(idGrupo, "")
        End Function


        Private _professores As Dictionary(Of Integer, DadosProfessor) = Nothing
        Private Function GetProfessores() As Dictionary(Of Integer, DadosProfessor)
            ' Rows are materialised as DadosProfessor objects and then keyed on their Pk_Professor
            ' property. That property must therefore be filled from the Pk_Professor column for
            ' the keys to be meaningful.
            If _professores IsNot Nothing Then Return _professores
            ' LINQ ToDictionary throws on a duplicate Pk_Professor.
            _professores = GalmelioDal.DALIDENT.DB.Select(Professor.Columns.Pk_Professor,
                                                      Professor.Columns.Nome,
                                                      Professor.Columns.NumeroContribuinte).
                                        From(Professor.Schema).ExecuteTypedList(Of DadosProfessor).
                                        ToDictionary(Function(r) r.Pk_Professor)


            Return _professores
        End Function

        ''' <summary>
        ''' The fallback is built anew on every call, so changing the object returned for an unknown
        ''' id never affects later lookups.
        ''' </summary>
        Public Function GetDadosProfessor(id As Integer) As DadosProfessor
            ' Unknown ids get a fresh empty DadosProfessor (Pk 0, empty name and number), never
            ' Nothing.
            Return GetProfessores.Try(id, New DadosProfessor)
        End Function
    End Class

    ''' <summary>
    ''' Strings default to empty so the fallback instance holds no Nothing values.
    ''' </summary>
    Class DadosProfessor
        ''' <summary>
        ''' This is the key GetProfessores indexes by. On the fallback instance it stays at its
        ''' default of 0.
        ''' </summary>
        Public Property Pk_Professor As Integer
        Public Property Nome As String = ""
        Public Property NumeroContribuinte As String = ""
    End Class

End Namespace
