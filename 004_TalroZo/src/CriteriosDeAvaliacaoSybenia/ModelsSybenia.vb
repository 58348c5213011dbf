' Defines data models for evaluation criteria and two stored preference objects, keyed by
' curriculum and school year. The obsolete nested classes form a tree: a year/subject
' configuration owns domains, a domain owns instruments, and an instrument owns per-period
' weights. The domain methods turn per-period percentages into shares of the domain weight and
' check whether a period reaches 100. AnosCriteriosAvaliacao totals the domain weights and copies
' that total down through UpdateNestedDominios. CorrespondenciaNiveisBasico and
' PreferenciasMostrarDisciplinasPauta go through NewModelPersistence under keys built from class
' name, year and curriculum, and their Get methods return defaults when nothing is stored.
Imports InovarDal
Imports System.ComponentModel.DataAnnotations
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.[Shared]
Imports System.Reflection
Imports System.Linq.Expressions
Imports TalroZo.CriteriosDeAvaliacaoSybenia.ModelsSybenia
Imports ServiceStack.OrmLite

Namespace CriteriosDeAvaliacaoSybenia

    Public Class ModelsSybenia

        Private Const DFAULTBASE As Integer = 100

        ''' <summary>
        ''' Key layout is class#year#curriculum, so idCurriculo 7, anoletivo 3 and classe "X" give
        ''' "X#3#7"; Save and Get must build the same string or a stored object is never found
        ''' again.
        ''' </summary>
        Private Shared Function BuildKey(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
            Return StringExt.FormatWith("{0}#{1}#{2}", classe, anoletivo, idCurriculo)
        End Function

        ''' <summary>
        ''' Obsolete with the error flag set makes any reference to this class outside its own
        ''' declarations a compile error, so these models can only be read here, not used by new
        ''' code.
        ''' </summary>
        <Obsolete("Usar os critérios em ORM", True)>
        Public Class PesoIntrumentoPerido
            Public Property Periodo As Integer
            Public Property Peso As Double
        End Class

        <Obsolete("Usar os critérios em ORM", True)>
        Public Class InstrumentosCriterios
            Public Sub New()
                Pesos = New List(Of PesoIntrumentoPerido)
            End Sub
            Public Property CodigoIntrumento As String
            Public Property Instrumento As String
            Public Property DataInico As Date?
            Public Property DataFim As Date?
            Public Property Pesos As List(Of PesoIntrumentoPerido)
        End Class

        <Obsolete("Usar os critérios em ORM", True)>
        Public Class DomoniosCriteriosAvaliacao

            Public Sub New()
                'Inicializar praticamente tudo. Vai-se poupar erros de gets e falta de inicializacoes dos objectos. pois o cuidado humano pode falhar no prprigramador
                Instrumentos = New List(Of InstrumentosCriterios)
            End Sub

            Public Property IDDominio As Integer

            Public Property Dominio As String

            Public Property Peso As Double

            Public Property Instrumentos As List(Of InstrumentosCriterios)

#Region "Resto do peso dos parciais do dominio disponiveis antes de inserir o final de certo parcial"
            ''' <summary>
            ''' These per-period values are entered separately from the instrument weights; period 1
            ''' has one value, period 2 has two and period 3 has three, matching how Resto and
            ''' SomaPesoPorPeriodoComResto add them up.
            ''' </summary>
            Public Property RemaningPeriodoUm As Double
            Public Property RemaningPeriodoDoisUm As Double
            Public Property RemaningPeriodoDoisDois As Double
            Public Property RemaningPeriodoTresUm As Double
            Public Property RemaningPeriodoTresDois As Double
            Public Property RemaningPeriodoTresTres As Double
            ''' <summary>
            ''' Starts from what the instruments leave free in the period and takes away the stored
            ''' values; any period other than 1 or 2, not just 3, falls into the three-value branch.
            ''' </summary>
            Public Function Resto(periodo As Integer) As Double
                'nao devem ser inseridos no modelo persistido
                If periodo = 1 Then
                    Resto = Me.RemaningPesoPorPeriodo(periodo) - RemaningPeriodoUm
                ElseIf periodo = 2 Then
                    Resto = Me.RemaningPesoPorPeriodo(periodo) - (RemaningPeriodoDoisUm + RemaningPeriodoDoisDois)
                Else
                    Resto = Me.RemaningPesoPorPeriodo(periodo) - (RemaningPeriodoTresUm + RemaningPeriodoTresDois + RemaningPeriodoTresTres)
                End If
            End Function

            ''' <summary>
            ''' Only set from outside through UpdateNestedDominios on the owning
            ''' AnosCriteriosAvaliacao, so they hold the total as of the last call and go stale when
            ''' domain weights change.
            ''' </summary>
            Private PesoRestante As Double
            Private PesoTotal As Double
            Public Function GetPesoRestante() As Double
                Return PesoRestante
            End Function
            Public Sub SetPesoRestante(valor As Double)
                PesoRestante = valor
            End Sub
            Public Function GetPesoTotal() As Double
                Return PesoTotal
            End Function
            Public Sub SetPesoTotal(valor As Double)
                PesoTotal = valor
            End Sub
#End Region

            'Imaginem se o peso de certo intrumento e de 80% para o primeiro semestre.
            'nao quer dizer que dos 80% seja percentagem do peso do dominio deste instrumento
            Public Function ConverteValorParaBasePesoDominio(PesoInstrumentoPorPeriodo As PesoIntrumentoPerido) As Double
                ' Example: an instrument weighing 80 in a period inside a domain weighing 40 gives
                ' 40 * 80 / 100 = 32 on the domain's scale.
                Return ConversorBase(PesoInstrumentoPorPeriodo.Peso, Me.Peso)
            End Function

            ''' <summary>
            ''' A zero domain weight returns zero directly; otherwise the value is treated as a
            ''' percentage of the converter.
            ''' </summary>
            Private Function ConversorBase(unknownBaseValue As Double, unknownConverter As Double) As Double
                Return If(unknownConverter = 0.0R, unknownConverter, (unknownConverter * unknownBaseValue) / 100)
            End Function

            'quanto de peso ainda falta preencher para realizar instrumentos
            Public Function RemaningPesoPorPeriodo(periodo As Integer) As Double
                ' Instrument weights for a period are read as percentages of 100, so instruments
                ' totalling 70 leave 30; the result goes negative if they exceed 100.
                Return 100 - SomaPesoPorPeriodo(periodo)
            End Function

            Public Function RemaningPesoPorPeriodoParaBasePesoDominio(periodo As Integer) As Double
                Return ConversorBase(RemaningPesoPorPeriodo(periodo), Me.Peso)
            End Function

            'Imergino que um dominio aparenta um selector solo. e essencia unica
            'os insstrumentos sao select many para uma objecto do tipo dominio
            Public Function SomaPesoPorPeriodo(periodo As Integer) As Double
                ' Flattens every instrument's Pesos list and sums those matching the period; no
                ' instruments or no match gives 0, and an instrument with two entries for the same
                ' period counts both.
                Return (From x In Me.Instrumentos From y In x.Pesos Where y.Periodo = periodo Select y.Peso).Sum
            End Function

            Public Function SomaPesoPorPeriodoComResto(periodo As Integer) As Double
                Dim resto = 0.0R
                ' Unlike Resto, a period outside 1 to 3 adds nothing here, so only the instrument
                ' weights are summed.
                If periodo = 1 Then resto = RemaningPeriodoUm
                If periodo = 2 Then resto = RemaningPeriodoDoisUm + RemaningPeriodoDoisDois
                If periodo = 3 Then resto = RemaningPeriodoTresUm + RemaningPeriodoTresDois + RemaningPeriodoTresTres
                Return (From x In Me.Instrumentos From y In x.Pesos Where y.Periodo = periodo Select y.Peso).Sum + resto
            End Function

            'Assim sendo, seria idicado que todas as sujestoes fossem para a demoninador.
            'ou seja, 100/0.8.
            Public Function SomaPesoPorPeriodoParaBasePesoDominio(periodo As Integer) As Double
                ' Example: instruments totalling 60 in a period of a domain weighing 50 give 30 on
                ' the domain's scale.
                Return ConversorBase(SomaPesoPorPeriodo(periodo), Me.Peso)
            End Function

            Public Function SomaPesoPorPeriodoComResto_MenorQue100Percent(periodo As Integer) As Boolean
                Dim sum = SomaPesoPorPeriodoComResto(periodo)
                ' Compares with a value just under 100 so a sum like 33.3 + 33.3 + 33.4, which may
                ' land a hair below 100 in floating point, still counts as complete.
                Return sum < Get100PercentComTolerancia()
            End Function

            Private Function Get100PercentComTolerancia() As Double
                '100 - 0.00...0001
                Return 99.9999999999999
            End Function
        End Class
        <Obsolete("Usar os critérios em ORM", True)>
        Public Class AnosCriteriosAvaliacao

            ''' <summary>
            ''' Defaults make a new config visible, give it an empty domain list so the sum methods
            ''' work at once, and mark it as coming from INOVAR_CLASSIS with module 0.
            ''' </summary>
            Public Sub New()
                Visivel = True
                Me.Dominios = New List(Of DomoniosCriteriosAvaliacao)
                AplicacaoOrigem = AppItem.[INOVAR_CLASSIS]
                IDModulo = 0
            End Sub

            Public Property Id As Integer

            Public Property IDCurriculo As Integer

            Public Property AnoLetivo As Integer

            Public Property IDAno As Integer

            Public Property IDTurma As Integer

            Public Property IDDisciplina As Integer

            Public Property IDGrupoOpcaoDisciplinar As Integer

            Public Property IDTipoDisciplina As Integer


            Public Property Disciplina As String

            Public Property Ano As String

            Public Property Customizado As Boolean

            Public Property Visivel As Boolean

            Public Property Dominios As List(Of DomoniosCriteriosAvaliacao)

            'deprecated
            Public Property OrdemAno As Integer
            'deprecated
            Public Property OrdemDisciplina As Integer

            Public Property AplicacaoOrigem As Integer

            Public Property IDModulo As Integer

            Public Function SomaTotalDominios() As Double
                ' Domain weights are percentages of the whole year/subject; an empty list sums to
                ' 0, so PercentagemRestante then returns 100.
                Return Me.Dominios.Sum(Function(x) x.Peso)
            End Function

            Public Function PercentagemRestante() As Double
                Return 100 - SomaTotalDominios()
            End Function

            ''' <summary>
            ''' Previews a total after replacing one weight without changing the list: a total of
            ''' 90, subtracting 30 and adding 50 gives 110.
            ''' </summary>
            Public Function SomaTotalDominios(pesoAdicionar As Double, pesoSubtrair As Double) As Double
                Return SomaTotalDominios() - pesoSubtrair + pesoAdicionar
            End Function


            ''' <summary>
            ''' Computes the total once and pushes the same total and remainder into every domain;
            ''' domains added or reweighted afterwards keep old values until this runs again.
            ''' </summary>
            Public Sub UpdateNestedDominios()
                Dim somaTotal = SomaTotalDominios()
                Dim pesoRestante = 100 - somaTotal
                For Each item In Dominios
                    item.SetPesoTotal(somaTotal)
                    item.SetPesoRestante(pesoRestante)
                Next
            End Sub

            ''' <summary>
            ''' Matches on class, year, subject, subject type, option group, module and origin app
            ''' only, so Id, curriculum, school year and the text names are ignored; Obj must not be
            ''' Nothing.
            ''' </summary>
            Public Function EIdenticoA(Obj As AnosCriteriosAvaliacao) As Boolean
                Return Me.IDTurma = Obj.IDTurma AndAlso
                        Me.IDAno = Obj.IDAno AndAlso
                        Me.IDDisciplina = Obj.IDDisciplina AndAlso
                        Me.IDTipoDisciplina = Obj.IDTipoDisciplina AndAlso
                        Me.IDGrupoOpcaoDisciplinar = Obj.IDGrupoOpcaoDisciplinar AndAlso
                        Me.IDModulo = Obj.IDModulo AndAlso
                        Me.AplicacaoOrigem = Obj.AplicacaoOrigem
            End Function


        End Class
        <Obsolete("Usar os critérios em ORM", True)>
        Public Class AnosDisciplinarParaAplicarConfig


            Public Property Fk_Disciplina As Integer
            Public Property Disciplina As String

            Public Property Fk_GrupoOpcaoDisciplinar As Integer
            Public Property Fk_TipoDisciplina As Integer


            Public Property Fk_Ano As Integer
            Public Property Ano As String

            'deprecated
            Public Property OrdemAno As Integer
            'deprecated
            Public Property OrdemDisciplina As Integer

            Public Property IDCurso As Integer
            Public Property Curso As String

            Public Property FK_Modulo As Integer
            ''' <summary>
            ''' Stored here as the AppItem enumeration, while AnosCriteriosAvaliacao keeps its
            ''' origin as a plain Integer.
            ''' </summary>
            Public Property AplicacaoOrigem As AppItem
        End Class

        Public Class CorrespondenciaNiveisBasico
            Public Class Nivel
                Public Property Nivel As Integer
                Public Property Inicio As String
                Public Property Fim As String
            End Class
            ''' <summary>
            ''' Ano lectivo do senerio. 
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property AnoLectivo As Integer
            Public Property IDCurriculo As Integer
            Public Property Niveis As List(Of Nivel)

            ''' <summary>
            ''' Reflection returns the declaring type's name, "CorrespondenciaNiveisBasico", used as
            ''' the first part of the storage key.
            ''' </summary>
            Public Shared Function GetName() As String
                Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            End Function

            Public Shared Sub Save(c As CorrespondenciaNiveisBasico)
                ' The key comes from the object's own curriculum and year, so changing either
                ' before saving writes under a different key.
                NewModelPersistence.SerializeModel(c, c.KEY)
            End Sub

            Public Shared Function [Get](idCurriculo As Integer, anoLetivo As Integer) As CorrespondenciaNiveisBasico
                Dim obj = NewModelPersistence.DeSerializeModel(Of CorrespondenciaNiveisBasico)(BuildKey(idCurriculo, anoLetivo, GetName()))
                ' Nothing stored for this curriculum and year yields a fresh object that is not
                ' saved until Save is called.
                If obj Is Nothing Then
                    obj = New CorrespondenciaNiveisBasico() With {
                    .AnoLectivo = anoLetivo,
                    .IDCurriculo = idCurriculo,
                    .Niveis = New List(Of Nivel)}
                    'prefill
                    For index = 1 To 5
                        ' Prefills levels 1 to 5 with empty Inicio and Fim so the caller always
                        ' receives five rows to fill.
                        obj.Niveis.Add(New Nivel() With {.Nivel = index})
                    Next
                End If
                Return obj
            End Function

            Public Function KEY() As String
                ' Builds the same class#year#curriculum string that Get reads, so Save and Get
                ' round-trip.
                Return BuildKey(IDCurriculo, AnoLectivo, GetName)
            End Function
        End Class

        Public Class PreferenciasMostrarDisciplinasPauta

            ''' <summary>
            ''' Id do curriculo 
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property IDCurriculo As Integer

            ''' <summary>
            ''' Esconde disciplinas para lançamento
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property SoDisciplinasPauta As Boolean

            ''' <summary>
            ''' Pode ser nullable, que significa que não se liga ao ano letivo. 
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property AnoLetivo As Integer

            Public Shared Function GetName() As String
                Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            End Function

            ''' <summary>
            ''' Always saves under the INOVAR_CLASSIS key, whatever app the preference was loaded
            ''' for.
            ''' </summary>
            Public Shared Sub Save(c As PreferenciasMostrarDisciplinasPauta)
                NewModelPersistence.SerializeModel(c, c.KEY(AppItem.INOVAR_CLASSIS))
            End Sub

            ''' <summary>
            '''  Inserir a logica. se alguem pediu o prof, usar esse 
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function KEY(Optional app As AppItem = AppItem.INOVAR_CLASSIS) As String
                ' Any app other than INOVAR_CLASSIS gets the same key with "#PROFISSIONAL"
                ' appended, e.g. "PreferenciasMostrarDisciplinasPauta#3#7#PROFISSIONAL".
                If app = AppItem.INOVAR_CLASSIS Then
                    Return BuildKey(IDCurriculo, AnoLetivo, GetName)
                Else
                    Return BuildKeyProfissional(IDCurriculo, AnoLetivo, GetName)
                End If

            End Function

            ''' <summary>
            ''' Shadows the outer ModelsSybenia.BuildKey with the same class#year#curriculum layout,
            ''' so inside this class calls resolve here.
            ''' </summary>
            Private Shared Function BuildKey(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
                Return StringExt.FormatWith("{0}#{1}#{2}", classe, anoletivo, idCurriculo)
            End Function

            Private Shared Function BuildKeyProfissional(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
                Return StringExt.FormatWith("{0}#{1}#{2}#PROFISSIONAL", classe, anoletivo, idCurriculo)
            End Function

            ''' <summary>
            ''' Without a stored value the default hides nothing (SoDisciplinasPauta False), and the
            ''' returned object is not persisted.
            ''' </summary>
            Public Shared Function [Get](idCurriculo As Integer, anoLetivo As Integer, Optional app As AppItem = AppItem.INOVAR_CLASSIS) As PreferenciasMostrarDisciplinasPauta
                'temos tambem que verificar a prefrencia do profissional
                Dim obj As PreferenciasMostrarDisciplinasPauta
                If app = AppItem.INOVAR_CLASSIS Then
                    obj = NewModelPersistence.DeSerializeModel(Of PreferenciasMostrarDisciplinasPauta)(BuildKey(idCurriculo, anoLetivo, GetName))
                    If obj Is Nothing Then
                        obj = New PreferenciasMostrarDisciplinasPauta() With {
                        .AnoLetivo = anoLetivo,
                        .IDCurriculo = idCurriculo,
                        .SoDisciplinasPauta = False}
                    End If
                Else
                    ' Non-INOVAR_CLASSIS requests ignore the given year and read the key built
                    ' with year 0, so one preference per curriculum applies to all years; a
                    ' default is also returned with year 0.
                    obj = NewModelPersistence.DeSerializeModel(Of PreferenciasMostrarDisciplinasPauta)(BuildKey(idCurriculo, 0, GetName))
                    If obj Is Nothing Then
                        obj = New PreferenciasMostrarDisciplinasPauta() With {
                        .IDCurriculo = idCurriculo,
                        .AnoLetivo = 0,
                        .SoDisciplinasPauta = False}
                    End If
                End If
                Return obj
            End Function
        End Class
    End Class
End Namespace
