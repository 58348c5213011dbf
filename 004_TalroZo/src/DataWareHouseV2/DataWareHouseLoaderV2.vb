' Builds the data warehouse for one school year. The constructor fixes the year, the level IDs to
' load, the school's NIF and whether semesters apply. The GetWareHouse overloads all funnel into
' the nine-argument one, which stores the requested data-set flags in fields before calling the
' initialization steps and returning the WH field. Those flags are shared state: DaAlunosEFA, for
' example, checks carregaEfa before it queries adult-education enrolments and maps them to typed
' records. A shared helper also ranks qualitative assessment values by their stored order.
Imports System.Security.Cryptography
Imports System.Linq
Imports System.Web.Caching

Imports ICSharpCode.SharpZipLib.Zip

Imports TalroZo.LoaderHelperDataStructs
Imports TalroZo.DataWareHouseV2.DataWareHouseLoaderV2.ProfissionalDateExtraTermosData
Imports TalroZo.DataWareHouseV2.LoaderHelperExcelHelper
Imports InovarDal
Imports InovarDal.subsonichelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data.DataRows
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALProfissional

Imports ServiceStack.OrmLite
Imports SubSonic.querybuilders
Imports SubSonic.Query
Imports MilaLia.Notificacoes


Namespace DataWareHouseV2
    Partial Public Class DataWareHouseLoaderV2

        ''' <summary>
        ''' Retorna um dicionário com os valores das avaliações qualitativas bem como a sua ordem
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetOrdemAvaliacaoQualitativa() As Dictionary(Of String, Integer)
            ' DISTINCT applies to the (Valor, Ordem) pair, so one Valor stored with two different
            ' Ordem values comes back twice. Rows without an Ordem, and rows linked only to level
            ' 5, are dropped, and the rest are sorted ascending by Ordem.
            Dim resultado As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select("Distinct " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor, TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).From(TabelaAvaliacaoQuantitativaQualitativa.Schema).InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn).Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).IsNotNull.And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsNotEqualTo(5).OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet.Tables(0)


            ' The counter gives a dense rank starting at 1 that ignores the stored Ordem numbers.
            ' For rows (A,2), (B,5), (A,7), the result is A=1 and B=2.
            Dim ordem As Integer = 1
            Dim valoresProcessados As New List(Of String)
            Dim resultadoOrdem As New Dictionary(Of String, Integer)
            For Each valores As DataRow In resultado.Rows
                Dim valor As String = valores.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor)
                ' Because rows arrive sorted by Ordem, only the first (lowest-order) occurrence of
                ' a value is ranked, and later duplicates are skipped without using up a rank.
                If valoresProcessados.Contains(valor) Then
                    'já foi processado
                    Continue For
                End If
                valoresProcessados.Add(valor)

                resultadoOrdem(valor) = ordem
                ordem += 1
            Next
            ' An empty query result yields an empty dictionary.
            Return resultadoOrdem
        End Function

#Region "PConstruct"
#Region "Properties"
        Private Year As Integer
        Private PK_Alunos As List(Of List(Of Integer))
        Private PK_Matriculas As List(Of List(Of Integer))
        Private PK_MatriculasProfissional As List(Of List(Of Integer))


        ''' <summary>
        ''' Field initializers run before the constructor body, which always reassigns both level
        ''' sets, so these defaults are only placeholders.
        ''' </summary>
        Private niveis As IEnumerable(Of Integer) = DW.LevelEnum.All.Select(Function(x) x.ID)
        Private niveisRegular As IEnumerable(Of Integer) = DW.LevelEnum.All.Select(Function(x) x.ID)

        Private WH As DW.WareHouse
        Private AWH As DW.ApoiosWareHouse


        Private NIFEscola As String
        Private escolaAcores As Boolean
        Private escolaUsaSemestres As Boolean

        ''' <summary>
        ''' Evaluated once, when the instance is created, not on each load.
        ''' </summary>
        Private haveProfissional As Boolean = SubSistema.TemProfissional(False)


        'nem todos conjuntos de dados sao necessarios em alguns modulos. aqui vamos informar
        'qual vai ser necessario, de modo a agilizar o carregamento de informacion
        Private carregaProfissional As Boolean = True
        ''' <summary>
        ''' Defaults used only until the nine-argument GetWareHouse overwrites every one of these
        ''' flags.
        ''' </summary>
        Private carregaRecorrente As Boolean = True
        Private carregaEfa As Boolean = True
        Private calculaPDAs As Boolean = True
        Private carregaFaltas As Boolean = True
        Private carregaComportamentos As Boolean = True
        ''' <summary>
        ''' Off by default, and only the nine-argument overload can turn it on.
        ''' </summary>
        Private notasProfissionalModulos As Boolean = False

        Private _mapper As LoaderMapper
        Private _dadosExtraLoader As DadosExtraTurmasLoader
        Private _dadosExtraLoaderPro As DadosExtraTurmasLoader

        ''' <summary>
        ''' Timing breakdown of last WareHouse load.
        ''' Keys are phase labels, values are milliseconds.
        ''' </summary>
        Private _phaseTimings As New Dictionary(Of String, Long)
        ''' <summary>
        ''' Returns the live dictionary, not a copy, so callers see and can change the loader's own
        ''' timings.
        ''' </summary>
        Public ReadOnly Property PhaseTimings As Dictionary(Of String, Long)
            Get
                Return _phaseTimings
            End Get
        End Property
#End Region


        ''' <summary>
        ''' When levels is given, both level sets come from it. When it is Nothing, niveis takes
        ''' every level and niveisRegular takes every level except the professional years.
        ''' </summary>
        Public Sub New(yearToLoad As Integer, escolaAcores As Boolean, nifEscola As String, Optional levels As DW.LevelEnum() = Nothing)

            ' Select is deferred, so niveis re-reads the levels array each time it is enumerated
            ' and reflects later changes to that array.
            If levels IsNot Nothing Then
                niveis = levels.Select(Function(x) x.ID)
            Else
                niveis = DW.LevelEnum.All.Select(Function(x) x.ID)
            End If

            If levels IsNot Nothing Then
                niveisRegular = levels.Select(Function(x) x.ID)
            Else
                ' Except also removes duplicate IDs, so niveisRegular holds each remaining level
                ' once.
                niveisRegular = DW.LevelEnum.All.Select(Function(x) x.ID).Except(DW.LevelEnum.AnosProfissional.Select(Function(x) x.ID))
            End If


            NIFEscola = nifEscola

            ' Key is the warehouse type's full name, a hash sign and the year, so each year gets
            ' its own name.
            Dim CacheNameWH As String = GetType(DW.WareHouse).FullName & "#" & yearToLoad

            Year = yearToLoad
            Me.escolaAcores = escolaAcores

            Dim escola = New DALIDENT.Escola(1)

            ' Semesters count only when the school uses them and the year is not before its first
            ' semester year. With a first semester year N, loading year N-1 gives False.
            Me.escolaUsaSemestres = escola.UsaSemestres AndAlso yearToLoad >= escola.AnoInicialSemestres

        End Sub

        ''' <summary>
        ''' Asks the subsystem on every call instead of caching the answer as haveProfissional does.
        ''' </summary>
        Private Function HaveEFA() As Boolean
            Return SubSistema.TemEfa()
        End Function

        Private Function HaveRecorrente() As Boolean
            Return SubSistema.TemRecorrente()
        End Function

        ''' <summary>
        ''' Inicializa o wareHouse
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetWareHouse() As DW.WareHouse
            ' All six flags are True, and the chained overloads also set comportamentos and faltas
            ' to True and module-based professional grades to False.
            Return GetWareHouse(True, True, True, True, True, True)
        End Function

        Public Function GetWareHouse(comProfissional As Boolean, comRecorrente As Boolean, comEFA As Boolean, calculaEstatisticaParaGalmelioConsulta As Boolean) As DW.WareHouse
            ' Apoios and PDAs default to True here.
            Return GetWareHouse(comProfissional, comRecorrente, comEFA, calculaEstatisticaParaGalmelioConsulta, True, True)
        End Function

        Public Function GetWareHouse(comProfissional As Boolean, comRecorrente As Boolean, comEFA As Boolean, calculaEstatisticaParaGalmelioConsulta As Boolean, calculaApoios As Boolean, calculaPDAs As Boolean) As DW.WareHouse
            Return GetWareHouse(comProfissional, comRecorrente, comEFA, calculaEstatisticaParaGalmelioConsulta, calculaApoios, calculaPDAs, True, True, False)
        End Function


        ''' <summary>
        ''' The flags are assigned before any initialization call, so a second call on the same
        ''' loader with different flags replaces the earlier choices.
        ''' </summary>
        Public Function GetWareHouse(comProfissional As Boolean, comRecorrente As Boolean, comEFA As Boolean, calculaEstatisticaParaGalmelioConsulta As Boolean, calculaApoios As Boolean, calculaPDAs As Boolean, carregaComportamentos As Boolean, carregaFaltas As Boolean, notasProfissionalComModulos As Boolean) As DW.WareHouse

            Me.carregaProfissional = comProfissional
            Me.carregaRecorrente = comRecorrente
            Me.carregaEfa = comEFA
            Me.calculaPDAs = calculaPDAs
            Me.carregaComportamentos = carregaComportamentos
            Me.carregaFaltas = carregaFaltas
            notasProfissionalModulos = notasProfissionalComModulos

            InitializeWareHouse()
            ' Apoios are built only on request, and independently of the statistics step below.
            If calculaApoios Then
                InitializeApoiosWareHouse()
            End If

            'the estatistics are calculated for the WH, so the WH must be populated first.
            If calculaEstatisticaParaGalmelioConsulta Then
                DataWareHouseLoaderConsulta.CalculaEstatisticaParaConsultaV2(Year, WH)
            End If


            ' Returns the instance field, so repeated calls on one loader hand back whatever the
            ' latest initialization left in WH.
            Return WH

        End Function

        ''' <summary>
        ''' Returns an empty list, with no database access, when EFA data was not requested or the
        ''' subsystem lacks EFA.
        ''' </summary>
        Private Function DaAlunosEFA() As List(Of DadosAlunoEFA)
            'se nao precisa de scolarear ensino fora regular, deixa assim.
            If Not carregaEfa OrElse Not HaveEFA() Then Return New List(Of DadosAlunoEFA)

            ' Database names are resolved at run time so the query can qualify tables across the
            ' identity and EFA databases.
            Dim ident As String = SQL.GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
            Dim idents As String = ident & ".dbo"

            Dim efa As String = SQL.GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa) & ".dbo"
            Dim u As New TalroZo.GLOBAL_.UtilService
            Dim bdEfa As String = SQL.GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa)


            ' The school year row is looked up by its Ano column. Its P1DataInicio and P3DataFim
            ' bound the classes selected below.
            Dim anoIdent As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, Year)

            ' Column aliases must match the DadosAlunoEFA member names for ToTypedList to fill
            ' them. ISNULL keeps empty fields as 0 or an empty string, and constant columns tag
            ' every row with FK_Nivel 100, TipoEnsino 3 and an empty EscalaoAse. A class is kept
            ' if it is running on the first day of the year, or if it starts before the year ends
            ' and finishes on or after that first day. For example, a class starting mid-year and
            ' ending after the year matches the second branch.
            Dim queryEfa As String =
"SELECT DISTINCT " & IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, " &
"ISNULL(" & IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " &
"ISNULL(" & ident & "." & IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " &
"ISNULL(" & IdentAluno.Columns.Sexo & ", '') Genero, " &
"ISNULL(" & IdentAluno.Columns.Nascimento & ", '') DataNascimento, " &
"ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " &
"ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " &
"ISNULL(" & IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " &
"ISNULL(" & IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " &
"ISNULL(" & IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " &
"ISNULL(" & IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " &
"ISNULL(" & IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " &
"ISNULL(" & IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade ," &
" ISNULL(" & IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia," &
" ISNULL(" & IdentAluno.Columns.Residencia & ", 0) Residencia ," &
" ISNULL(" & IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade ," &
" ISNULL(" & IdentAluno.Columns.NFiscal & ", 0) NIF, " &
"ISNULL(" & IdentAluno.Columns.Mae & ", '') Mae, " &
"ISNULL(" & IdentAluno.Columns.Pai & ", '') Pai, " &
"ISNULL(" & efa & ".EFA_Matricula.IdEncarregadoEduc, '') IDEncarregadoEducacao , " &
"ISNULL(" & IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " &
"ISNULL(" & IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " &
"ISNULL(" & IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " &
"ISNULL(" & IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " &
"ISNULL(" & IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " &
"ISNULL(" & IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " &
"ISNULL(" & IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " &
"ISNULL(" & IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " &
"ISNULL(" & IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " &
"ISNULL(" & IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " &
"ISNULL(" & IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " &
"ISNULL(" & IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " &
"ISNULL(" & IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " &
"ISNULL(" & IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, " &
efa & ".EFA_Turma.IdEscola PK_Escola, " &
bdEfa & "." & DALEducacaoFormacaoAdultos.Curso.DesignacaoColumn.QualifiedName & "   Curriculo, " &
bdEfa & "." & DALEducacaoFormacaoAdultos.Curso.Pk_CursoColumn.QualifiedName & "   IDCurriculo , " &
efa & ".EFA_Matricula.Id PK_Matricula, " &
efa & ".EFA_Matricula.TemComputador TemComputador, " &
efa & ".EFA_Matricula.TemInternet TemInternet, " &
" cast('' as varchar(2)) EscalaoAse , " &
efa & ".EFA_Matricula.Fk_Situacao PK_SituacaoMatricula, " &
efa & ".EFA_Matricula.DataSituacao DataSituacao, " &
"ISNULL(" & efa & ".EFA_Matricula.NumOrdem, 0) OrdemNaTurma, " &
efa & ".EFA_Matricula.DataMatricula DataMatricula, " &
" 100 FK_Nivel , " &
efa & ".EFA_Turma.Id PK_Turma, " &
" ISNULL(" & efa & ".EFA_Turma.Designacao, '') + ' - ' + ISNULL(" & efa & ".EFA_Turma.NomeReferencial, 'Escolar') Turma, " &
" cast(3 as int) TipoEnsino, " &
" ISNULL(" & IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " &
"ISNULL(" & IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " &
" from " & DALIDENT.Tables.IdentAluno & " join " & efa & ".EFA_Matricula on " & IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & efa & ".EFA_Matricula.IdAluno " &
 "join " & efa & ".EFA_Turma on " & efa & ".EFA_Matricula.IdTurma = " & efa & ".EFA_Turma.Id " &
 "join " & efa & "." & DALEducacaoFormacaoAdultos.Tables.Curso & " on " & efa & ".EFA_Turma.IdTipologia = " & bdEfa & "." & DALEducacaoFormacaoAdultos.Curso.Pk_CursoColumn.QualifiedName &
" where ( " & efa & ".EFA_Turma.Inicio <= @P1DataInicio And " & efa & ".EFA_Turma.Fim >= @P1DataInicio ) " &
"Or " &
" ( " & efa & ".EFA_Turma.Inicio < @P3DataFim And " & efa & ".EFA_Turma.Fim >= @P1DataInicio ) " &
" "
            ' Both dates are passed as parameters with their time part removed by .Date. The typed
            ' list is built from the table before the Using block disposes it on return.
            Using dtAlunosEfa As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, queryEfa,
                                        SQL.Parameter("P1DataInicio", anoIdent.P1DataInicio.Date),
                                        SQL.Parameter("P3DataFim", anoIdent.P3DataFim.Date))

                Return TalroZo.GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.DadosAlunoEFA)(dtAlunosEfa)
            End Using

        End Function


#End Region
    End Class

End Namespace
