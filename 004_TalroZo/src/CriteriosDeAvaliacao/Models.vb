' Holds models for evaluation criteria: a weight hierarchy (a year's subject, its domains, their
' instruments and per-period instrument weights) plus two small settings stored through
' NewModelPersistence under string keys. Weights are percentages. Domain weights in a year are
' measured against 100, instrument weights within one period of a domain are measured against 100,
' and the domain weight scales them down into the year's base. A year object has to push its
' totals into its domains with UpdateNestedDominios, because each domain keeps them as private
' copies. The persisted settings build keys from class name, school year and curriculum id, so
' Save and Get meet on the same entry.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared

Namespace CriteriosDeAvaliacao

''' <summary>
''' Container for the nested model classes. The classes marked Obsolete with True cause a compile
''' error wherever they are referenced.
''' </summary>
Public Class Models
    Const DFAULTBASE As Integer = 100

    ''' <summary>
    ''' The key joins class name, school year and curriculum id with #. For curriculum 7, year 3 and
    ''' CorrespondenciaNiveisBasico the pattern gives CorrespondenciaNiveisBasico#3#7. KEY and Get
    ''' both call this, so they always agree on the order.
    ''' </summary>
    Private Shared Function BuildKey(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
        Return "{0}#{1}#{2}".FormatWith(classe, anoletivo, idCurriculo)
    End Function
    <Obsolete("Usar os critérios em ORM", True)>
    Public Class PesoIntrumentoPerido
        Property Periodo As Integer
        Property Peso As Double
    End Class
    <Obsolete("Usar os critérios em ORM", True)>
    Public Class InstrumentosCriterios
        Property CodigoIntrumento As String
        Property Instrumento As String
        Property DataInico As Date?
        Property DataFim As Date?
        Property Pesos As List(Of PesoIntrumentoPerido) = New List(Of PesoIntrumentoPerido)
    End Class
    <Obsolete("Usar os critérios em ORM", True)>
    Public Class DomoniosCriteriosAvaliacao
        Property IDDominio As Integer
        Property Dominio As String
        Property Peso As Double
        Property Instrumentos As List(Of InstrumentosCriterios) = New List(Of InstrumentosCriterios)
        Property RemaningPeriodoUm As Double
        Property RemaningPeriodoDoisUm As Double
        Property RemaningPeriodoDoisDois As Double
        Property RemaningPeriodoTresUm As Double
        Property RemaningPeriodoTresDois As Double
        Property RemaningPeriodoTresTres As Double

        ''' <summary>
        ''' Weight still free in a period after the instruments and that period's Remaning fields.
        ''' For example, if instruments take 30 and 40 in period 2, 30 is left, and with DoisUm 10
        ''' and DoisDois 5 this returns 15. Any period other than 1 or 2 uses the period-3 fields.
        ''' </summary>
        Function Resto(periodo As Integer) As Double
            If periodo = 1 Then
                Resto = RemaningPesoPorPeriodo(periodo) - RemaningPeriodoUm
            ElseIf periodo = 2 Then
                Resto = RemaningPesoPorPeriodo(periodo) - (RemaningPeriodoDoisUm + RemaningPeriodoDoisDois)
            Else
                Resto = RemaningPesoPorPeriodo(periodo) - (RemaningPeriodoTresUm + RemaningPeriodoTresDois + RemaningPeriodoTresTres)
            End If
        End Function
        ''' <summary>
        ''' Private copies set only by AnosCriteriosAvaliacao.UpdateNestedDominios. They go stale if
        ''' the year's domain list changes without calling it again.
        ''' </summary>
        Private PesoRestante As Double
        Private PesoTotal As Double
        Function GetPesoRestante() As Double
            Return PesoRestante
        End Function
        Sub SetPesoRestante(valor As Double)
            PesoRestante = valor
        End Sub
        Function GetPesoTotal() As Double
            Return PesoTotal
        End Function
        Sub SetPesoTotal(valor As Double)
            PesoTotal = valor
        End Sub
        ''' <summary>
        ''' Scales an instrument's period percentage into the year base. Domain weight 40 and
        ''' instrument weight 25 give 10.
        ''' </summary>
        Function ConverteValorParaBasePesoDominio(PesoInstrumentoPorPeriodo As PesoIntrumentoPerido) As Double
            Return ConversorBase(PesoInstrumentoPorPeriodo.Peso, Peso)
        End Function
        Private Function ConversorBase(unknownBaseValue As Double, unknownConverter As Double) As Double
            ' A zero converter returns 0, the same result the formula would give.
            If unknownConverter = 0 Then Return unknownConverter
            Return (unknownConverter * unknownBaseValue) / 100
        End Function
        ''' <summary>
        ''' For example, instrument weights of 20 and 50 in the period leave 30.
        ''' </summary>
        Function RemaningPesoPorPeriodo(periodo As Integer) As Double
            Return 100 - SomaPesoPorPeriodo(periodo)
        End Function
        Function RemaningPesoPorPeriodoParaBasePesoDominio(periodo As Integer) As Double
            Return ConversorBase(RemaningPesoPorPeriodo(periodo), Peso)
        End Function
        Function SomaPesoPorPeriodo(periodo As Integer) As Double
            ' Flattens every instrument's weights and keeps only those for the requested period. A
            ' period with no entries sums to 0.
            Return Me.Instrumentos.SelectMany(Function(x) x.Pesos).Where(Function(x) x.Periodo = periodo).Sum(Function(x) x.Peso)
        End Function
        ''' <summary>
        ''' Like SomaPesoPorPeriodo, but it adds the period's Remaning fields. Periods outside 1 to
        ''' 3 add nothing.
        ''' </summary>
        Function SomaPesoPorPeriodoComResto(periodo As Integer) As Double
            Dim res As Double = 0
            If periodo = 1 Then
                res = RemaningPeriodoUm
            ElseIf periodo = 2 Then
                res = RemaningPeriodoDoisUm + RemaningPeriodoDoisDois
            ElseIf periodo = 3 Then
                res = RemaningPeriodoTresUm + RemaningPeriodoTresDois + RemaningPeriodoTresTres
            End If
            Return Me.Instrumentos.SelectMany(Function(x) x.Pesos).Where(Function(x) x.Periodo = periodo).Sum(Function(x) x.Peso) + res
        End Function
        Function SomaPesoPorPeriodoParaBasePesoDominio(periodo As Integer) As Double
            Return ConversorBase(SomaPesoPorPeriodo(periodo), Peso)
        End Function
        ''' <summary>
        ''' True while the period, including its Remaning amounts, is still short of a full 100.
        ''' </summary>
        Function SomaPesoPorPeriodoComResto_MenorQue100Percent(periodo As Integer) As Boolean
            Dim valor = SomaPesoPorPeriodoComResto(periodo)
            Return valor < Get100PercentComTolerancia()
        End Function

        ''' <summary>
        ''' 100 minus 1e-13, so a floating-point sum that misses 100 by less than that still counts
        ''' as complete and does not report a shortfall.
        ''' </summary>
        Private Function Get100PercentComTolerancia() As Double
            Return 100 - 0.0000000000001
        End Function

    End Class
    <Obsolete("Usar os critérios em ORM", True)>
    Public Class AnosCriteriosAvaliacao
        Public Sub New()
        End Sub
        Property Id As Integer
        Property IDCurriculo As Integer
        Property AnoLetivo As Integer
        Property IDAno As Integer
        Property IDTurma As Integer
        'Novo para corrigir erros por causa de turmas temporárias em Novo Currículo
        Property IDDisciplina As Integer
        Property IDGrupoOpcaoDisciplinar As Integer
        Property IDTipoDisciplina As Integer
        Property Disciplina As String
        Property Ano As String
        Property Customizado As Boolean
        Property Visivel As Boolean = True
        Property Dominios As List(Of DomoniosCriteriosAvaliacao) = New List(Of DomoniosCriteriosAvaliacao)
        Property OrdemAno As Integer
        Property OrdemDisciplina As Integer
        Property AplicacaoOrigem As Integer = 2

        ''' <summary>
        ''' Sum of the domain weights. An empty list gives 0, which leaves the whole 100 free in
        ''' PercentagemRestante.
        ''' </summary>
        Function SomaTotalDominios() As Double
            Return Dominios.Sum(Function(x) x.Peso)
        End Function
        Function PercentagemRestante() As Double
            Return 100 - SomaTotalDominios()
        End Function
        ''' <summary>
        ''' Previews the total when one domain weight is replaced. With a total of 80, subtracting
        ''' an old 20 and adding a new 35 gives 95.
        ''' </summary>
        Function SomaTotalDominios(ByVal pesoAdicionar As Double, ByVal pesoSubtrair As Double) As Double
            Return Me.SomaTotalDominios() - pesoSubtrair + pesoAdicionar
        End Function
        ''' <summary>
        ''' Copies the year's total and what is left of 100 into every domain. It must run after
        ''' domains or their weights change, because the domains cannot read their parent.
        ''' </summary>
        Sub UpdateNestedDominios()
            Dim peso = SomaTotalDominios()
            Dim restante = 100 - peso
            For Each item In Dominios
                item.SetPesoTotal(peso)
                item.SetPesoRestante(restante)
            Next
        End Sub
        ''' <summary>
        ''' Matches on class, year, subject, subject type, option group, module and origin app only.
        ''' Id, IDCurriculo and AnoLetivo are ignored, so records from other curricula or years can
        ''' still match.
        ''' </summary>
        Function EIdenticoA(Obj As AnosCriteriosAvaliacao) As Boolean
            If Me.IDTurma = Obj.IDTurma _
                AndAlso Me.IDAno = Obj.IDAno _
                AndAlso Me.IDDisciplina = Obj.IDDisciplina _
                AndAlso Me.IDTipoDisciplina = Obj.IDTipoDisciplina _
                AndAlso Me.IDGrupoOpcaoDisciplinar = Obj.IDGrupoOpcaoDisciplinar _
                AndAlso Me.IDModulo = Obj.IDModulo _
                AndAlso Me.AplicacaoOrigem = Obj.AplicacaoOrigem Then Return True
            Return False
        End Function

        Property IDModulo As Integer = 0

    End Class
    <Obsolete("Usar os critérios em ORM", True)>
    Public Class AnosDisciplinarParaAplicarConfig
        Property Fk_Disciplina As Integer
        Property Disciplina As String
        Property Fk_GrupoOpcaoDisciplinar As Integer
        Property Fk_TipoDisciplina As Integer
        Property Fk_Ano As Integer
        Property Ano As String
        Property OrdemAno As Integer
        Property OrdemDisciplina As Integer
        Property IDCurso As Integer
        Property Curso As String

        'Novo Currículo
        Property FK_Modulo As Integer
        Property AplicacaoOrigem As AppItem

    End Class
    ''' <summary>
    ''' A persisted level table for one curriculum and school year, with each level carrying an
    ''' Inicio and a Fim.
    ''' </summary>
    Public Class CorrespondenciaNiveisBasico
        Property AnoLectivo As Integer
        Property IDCurriculo As Integer

        Property Niveis As List(Of Nivel)

        ''' <summary>
        ''' Reflection on the current method returns the declaring class's simple name, here
        ''' CorrespondenciaNiveisBasico. Each persisted class defines its own copy, so the key
        ''' prefixes differ.
        ''' </summary>
        Public Shared Function GetName() As String
            Return Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        End Function

        Public Shared Sub Save(c As CorrespondenciaNiveisBasico)
            ' Stores under KEY(), which Get rebuilds from the same curriculum and year, so a later
            ' Get finds this entry.
            NewModelPersistence.SerializeModel(c, c.KEY())
        End Sub

        Public Shared Function [Get](idCurriculo As Integer, anoLetivo As Integer) As CorrespondenciaNiveisBasico
            Dim c = NewModelPersistence.DeSerializeModel(Of CorrespondenciaNiveisBasico)(BuildKey(idCurriculo, anoLetivo, GetName))
            ' When nothing is stored, a default is built in memory and is not saved until Save is
            ' called.
            If c Is Nothing Then
                c = New CorrespondenciaNiveisBasico With {
                    .AnoLectivo = anoLetivo,
                    .IDCurriculo = idCurriculo,
                    .Niveis = New List(Of Nivel)
                }

                ' The default holds levels 1 to 5, with Inicio and Fim left unset.
                For n As Integer = 1 To 5
                    c.Niveis.Add(New Nivel With {.Nivel = n})
                Next

            End If
            Return c
        End Function

        Public Function KEY() As String
            Return BuildKey(IDCurriculo, AnoLectivo, GetName)
        End Function


        Class Nivel
            Property Nivel As Integer
            Property Inicio As String
            Property Fim As String
        End Class
    End Class
    <Obsolete("Usar Semestres.Criterios.PreferenciasMostraDisciplinasPauta", True)>
    Public Class PreferenciasMostrarDisciplinasPauta
        Property IDCurriculo As Integer
        Property SoDisciplinasPauta As Boolean
        Property AnoLetivo As Integer

        Public Shared Function GetName() As String
            Return Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        End Function

        Public Shared Sub Save(c As PreferenciasMostrarDisciplinasPauta)
            NewModelPersistence.SerializeModel(c, c.KEY())
        End Sub
        ''' <summary>
        ''' The key format depends on the app. For the default app it matches what Get reads, so a
        ''' saved per-year preference is found again.
        ''' </summary>
        Public Function KEY(Optional app As AppItem = AppItem.MilaLia) As String
            If app = AppItem.MilaLia Then
                Return BuildKey(IDCurriculo, AnoLetivo, GetName)
            Else
                Return BuildKeyProfissional(IDCurriculo, AnoLetivo, GetName)
            End If
        End Function
        Private Shared Function BuildKey(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
            Return "{0}#{1}#{2}".FormatWith(classe, anoletivo, idCurriculo)
        End Function
        Private Shared Function BuildKeyProfissional(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
            ' Same key with a suffix, so MilaLia and other apps never share a stored entry.
            Return "{0}#{1}#{2}#PROFISSIONAL".FormatWith(classe, anoletivo, idCurriculo)
        End Function
        Public Shared Function [Get](idCurriculo As Integer, anoLetivo As Integer, Optional app As AppItem = AppItem.MilaLia) As PreferenciasMostrarDisciplinasPauta
            If app = AppItem.MilaLia Then
                ' The default app reads one entry per curriculum and school year. If nothing is
                ' stored, it returns an unsaved instance with SoDisciplinasPauta set to False.
                Dim md = NewModelPersistence.DeSerializeModel(Of PreferenciasMostrarDisciplinasPauta)(BuildKey(idCurriculo, anoLetivo, GetName))
                If md Is Nothing Then
                    md = New PreferenciasMostrarDisciplinasPauta With {.AnoLetivo = anoLetivo, .IDCurriculo = idCurriculo, .SoDisciplinasPauta = False}
                End If
                Return md
            Else
                ' Other apps keep one preference per curriculum, read with the year fixed at 0.
                ' Save on such an instance writes the same key, since its AnoLetivo is 0 and KEY
                ' defaults to MilaLia.
                Dim md = NewModelPersistence.DeSerializeModel(Of PreferenciasMostrarDisciplinasPauta)(BuildKey(idCurriculo, 0, GetName))
                If md Is Nothing Then
                    md = New PreferenciasMostrarDisciplinasPauta With {.IDCurriculo = idCurriculo, .AnoLetivo = 0, .SoDisciplinasPauta = False}
                End If
                Return md
            End If

        End Function
    End Class

End Class

End Namespace
