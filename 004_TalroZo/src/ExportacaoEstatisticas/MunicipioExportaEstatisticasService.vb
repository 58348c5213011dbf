' Gathers enrolment statistics for one school grouping. The constructor checks the school's
' central-enrolment settings and builds each statistics endpoint from one base URL. It then loads
' the grouping's schools and calls RecarregaDW. Two helpers count enrolments flagged ReduzTurma
' among given ids, each in its own database. Three helpers read dados.Turmas and turn MISI classes
' into fractional class counts, where classes linked in TurmaAgrupadaParaMISI share a single unit.
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Reporting
Imports i9.Relatorios
Imports i9.Reporting
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Newtonsoft.Json
Imports System.Configuration
Imports TalroZo.Shared
Imports DW

Namespace ExportacaoEstatisticas

    Partial Public Class MunicipioExportaEstatisticasService

#Region "private variables"

        Private dados As WareHouse
        Private codMunicipio As Integer
        Private codAgrupamento As Integer

        Private escolasAgrupamento As IEnumerable(Of GLOBAL_.Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)

        Private situacoesValidas As IEnumerable(Of RegistrationSituationEnum) = WareHouse.AlunosComSituacaoAvaliacao

        ''' <summary>
        ''' Absolute endpoint URLs, each ending in a slash, built once in the constructor from the
        ''' configured base address; apiKey holds the school's AppKey.
        ''' </summary>
        Private apiPre, api1C, api2C, api3C, apiSec, apiEfa, apiVocacional, apiCef, apiListaAlunos, apiTotaisDashboard, apiTotaisNacionalidade, apiKey As String
        Private nomeAgrupamento As String
        Private NIF As String
        Private AnoLectivo As Integer
        Private HorasDeValidadeDoDW As Integer
        Private EscolaAcores As Boolean
#End Region

        ''' <summary>
        ''' Throws ConfigurationErrorsException when the school record is new or lacks a
        ''' municipality code, app key or endpoint; the throw leaves before any field below is
        ''' assigned and before RecarregaDW runs.
        ''' </summary>
        Public Sub New(ByVal FK_Escola As Integer, ByVal AnoLectivo As Integer, Optional ByVal HorasDeValidadeDoDW As Integer = 20)
            Dim reg = New Escola(FK_Escola)
            If reg.IsNew OrElse String.IsNullOrWhiteSpace(reg.CodigoMunicipio) OrElse String.IsNullOrWhiteSpace(reg.AppKey) OrElse String.IsNullOrWhiteSpace(reg.EndpointCentralMatriculas) Then
                Throw New ConfigurationErrorsException("Central de matricula não configurada.")
            Else
                apiKey = reg.AppKey
                codAgrupamento = CInt(reg.CodigoEscola)
                codMunicipio = CInt(reg.CodigoMunicipio)
                ' Removing every trailing slash first means a base ending in one or more slashes
                ' still joins to exactly one slash before "api".
                Dim url = reg.EndpointCentralMatriculas.TrimEnd("/"c)
                apiPre = url & "/api/estatistica/pre/"
                api1C = url & "/api/estatistica/primeirociclo/"
                api2C = url & "/api/estatistica/segundociclo/"
                api3C = url & "/api/estatistica/terceirociclo/"
                apiSec = url & "/api/estatistica/secundario/"
                apiEfa = url & "/api/estatistica/efa/"
                apiCef = url & "/api/estatistica/cef/"
                apiVocacional = url & "/api/estatistica/vocacional/"
                apiListaAlunos = url & "/api/estatistica/ListagemAlunos/"
                apiTotaisDashboard = url & "/api/estatistica/TotaisDashBoard/"
                apiTotaisNacionalidade = url & "/api/estatistica/TotaisPorNaturalidade/"

                Dim agrupamentoService As New GLOBAL_.EscolaService()

                escolasAgrupamento = agrupamentoService.DaListaEscolaAgrupamento(FK_Escola, True)
                nomeAgrupamento = reg.NomeEscola
                EscolaAcores = reg.Fk_Dre = 6
                NIF = reg.Nif
            End If
            ' Reached only when validation passed; both values are stored before RecarregaDW is
            ' called.
            Me.HorasDeValidadeDoDW = HorasDeValidadeDoDW

            Me.AnoLectivo = AnoLectivo
            RecarregaDW()
        End Sub


        Private Function GetContagemRedutores(lIdMatriculas As List(Of Integer)) As Integer

            ' Counts rows in the Matricula table, among the given ids, whose ReduzTurma equals 1.
            Return InovarDal.DALENSINOBASICO.DB.Select("COUNT(" & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & ")").From(InovarDal.DALENSINOBASICO.Tables.Matricula).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.ReduzTurma).IsEqualTo(1).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(lIdMatriculas).ExecuteScalar(Of Integer)()
        End Function
        ''' <summary>
        ''' Same count as GetContagemRedutores, but taken from the Matricula table of the
        ''' InovarRecorrenteDAL database.
        ''' </summary>
        Private Function GetContagemRedutoresRecorrente(lIdMatriculas As List(Of Integer)) As Integer

            Return InovarRecorrenteDAL.DAL.DB.Select("COUNT(" & InovarRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula & ")").From(InovarRecorrenteDAL.DAL.Tables.Matricula).Where(InovarRecorrenteDAL.DAL.Matricula.Columns.ReduzTurma).IsEqualTo(1).And(InovarRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula).In(lIdMatriculas).ExecuteScalar(Of Integer)()
        End Function
        ''' <summary>
        ''' Returns how many classes the given ids amount to when classes grouped together for MISI
        ''' count as one shared class, so the result can be fractional.
        ''' </summary>
        Private Function GetContagemRealDeTurmas(lIdsTurma As List(Of String)) As Double
            ' Distinct MISI class ids at pre-school, basic, CEF, secondary or vocational levels;
            ' the outer parentheses make the MISI test apply to every level, vocational included.
            Dim idsClasseNBasico = (From x In dados.Turmas Where (x.MISI = True And ((LevelEnum.AnosBasico.Contains(x.Level) OrElse LevelEnum.AnosCEF.Contains(x.Level) OrElse LevelEnum.AnosPre.Contains(x.Level) OrElse LevelEnum.AnosSecundario.Contains(x.Level)) OrElse LevelEnum.AnosVocacional.Contains(x.Level))) Select x.ID Distinct).ToList

            Dim turmasAgrupadas As List(Of TurmaAgrupadaParaMISI)

            ' Essas turmas da parte regular do EB sao repetidas no sistema

            turmasAgrupadas = InovarDal.DALENSINOBASICO.DB.Select().From(TurmaAgrupadaParaMISI.Schema).Where(TurmaAgrupadaParaMISI.Columns.Fk_TurmaAgrupada).In(idsClasseNBasico).And(TurmaAgrupadaParaMISI.Columns.Regular).IsNotEqualTo(0).ExecuteAsCollection(Of TurmaAgrupadaParaMISICollection)().GetList()

            ' Maps each class id to the id whose unit it shares: each selected class maps to
            ' itself, and each grouping row maps Fk_Turma to Fk_TurmaEFA.
            Dim dTurmaTotal = New Dictionary(Of String, String)()

            idsClasseNBasico.ForEach(Sub(s) dTurmaTotal.Add(s, s))
            ' Dictionary.Add throws ArgumentException if an Fk_Turma is already a key, whether it
            ' is one of the selected ids or appears in two grouping rows.
            turmasAgrupadas.ForEach(Sub(s) dTurmaTotal.Add(s.Fk_Turma, s.Fk_TurmaEFA))

            Dim ret As New Dictionary(Of String, Double)
            For Each turmaTotal In dTurmaTotal

                Dim turma = turmaTotal.Key
                Dim total = turmaTotal.Value

                ' count is never zero because the entry itself always matches. Example: if A maps
                ' to itself and B and C both map to A, count is 3, so A, B and C each get 1/3.
                Dim count = Aggregate t In dTurmaTotal Where t.Value = total Into Contagem = Count()

                ret(turma) = 1 / count
            Next

            ' Only requested ids contribute, and ids absent from the dictionary add nothing, so an
            ' empty list gives 0. With the example above, asking for A, B and C sums to 1, while
            ' asking only for B gives about 0.33.
            Return (From t In ret Where lIdsTurma.Contains(t.Key) Select t.Value).Sum()
        End Function
        ''' <summary>
        ''' Same sharing rule as GetContagemRealDeTurmas, limited to professional-level MISI classes
        ''' and to grouping rows whose Profissional flag is non-zero.
        ''' </summary>
        Private Function GetContagemRealDeTurmasProfissional(lIdsTurma As List(Of String)) As Double
            Dim idsClasseProfissional = (From x In dados.Turmas Where (x.MISI And (LevelEnum.AnosProfissional.Contains(x.Level))) Select x.ID Distinct).ToList

            Dim turmasAgrupadas As List(Of TurmaAgrupadaParaMISI)


            turmasAgrupadas = InovarDal.DALENSINOBASICO.DB.Select().From(TurmaAgrupadaParaMISI.Schema).Where(TurmaAgrupadaParaMISI.Columns.Fk_TurmaAgrupada).In(idsClasseProfissional).And(TurmaAgrupadaParaMISI.Columns.Profissional).IsNotEqualTo(0).ExecuteAsCollection(Of TurmaAgrupadaParaMISICollection)().GetList()

            Dim dTurmaTotal = New Dictionary(Of String, String)()

            idsClasseProfissional.ForEach(Sub(s) dTurmaTotal.Add(s, s))
            ' As in the regular version, a duplicate Fk_Turma key makes Add throw
            ' ArgumentException.
            turmasAgrupadas.ForEach(Sub(s) dTurmaTotal.Add(s.Fk_Turma, s.Fk_TurmaEFA))

            Dim ret As New Dictionary(Of String, Double)
            For Each turmaTotal In dTurmaTotal

                Dim turma = turmaTotal.Key
                Dim total = turmaTotal.Value

                Dim count = Aggregate t In dTurmaTotal Where t.Value = total Into Contagem = Count()

                ret(turma) = 1 / count
            Next

            Return (From t In ret Where lIdsTurma.Contains(t.Key) Select t.Value).Sum()
        End Function

        ''' <summary>
        ''' Same sharing rule for recurrent-level MISI classes and grouping rows with a non-zero
        ''' Recorrente flag. The grouping table is still read through InovarDal.DALENSINOBASICO, not
        ''' the recurrent database.
        ''' </summary>
        Private Function GetContagemRealDeTurmasRecorrente(lIdsTurma As List(Of String)) As Double
            Dim idsClasseRecorrente = (From x In dados.Turmas Where (x.MISI And (LevelEnum.AnosRecorrente.Contains(x.Level))) Select x.ID Distinct).ToList

            Dim turmasAgrupadas As List(Of TurmaAgrupadaParaMISI)


            turmasAgrupadas = InovarDal.DALENSINOBASICO.DB.Select().From(TurmaAgrupadaParaMISI.Schema).Where(TurmaAgrupadaParaMISI.Columns.Fk_TurmaAgrupada).In(idsClasseRecorrente).And(TurmaAgrupadaParaMISI.Columns.Recorrente).IsNotEqualTo(0).ExecuteAsCollection(Of TurmaAgrupadaParaMISICollection)().GetList()

            Dim dTurmaTotal = New Dictionary(Of String, String)()

            idsClasseRecorrente.ForEach(Sub(s) dTurmaTotal.Add(s, s))
            turmasAgrupadas.ForEach(Sub(s) dTurmaTotal.Add(s.Fk_Turma, s.Fk_TurmaEFA))

            Dim ret As New Dictionary(Of String, Double)
            For Each turmaTotal In dTurmaTotal

                Dim turma = turmaTotal.Key
                Dim total = turmaTotal.Value

                Dim count = Aggregate t In dTurmaTotal Where t.Value = total Into Contagem = Count()

                ret(turma) = 1 / count
            Next

            ' Each requested id adds its share 1/count, so a group of two classes requested
            ' together counts as exactly one class.
            Return (From t In ret Where lIdsTurma.Contains(t.Key) Select t.Value).Sum()
        End Function

    End Class

End Namespace
