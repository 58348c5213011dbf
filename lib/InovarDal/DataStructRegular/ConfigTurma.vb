Imports InovarDal.IdentOrmModel

Namespace DataStructRegular

    ''' <summary>
    ''' The evaluation settings of a class in the classic three terms: the terms' and intermediate
    ''' moments' dates (1 January 1900 when not set), and what is locked and published in each.
    ''' Kept as JSON in the class's extra data.
    ''' </summary>
    Public Class ConfigTurmaAvaliacao
        Public Shared ReadOnly SemData As New Date(1900, 1, 1)

        Public Property Inicio1P As Date = SemData
        Public Property Fim1P As Date = SemData
        Public Property Inicio2P As Date = SemData
        Public Property Fim2P As Date = SemData
        Public Property Inicio3P As Date = SemData
        Public Property Fim3P As Date = SemData
        Public Property Intercalar1P As Date = SemData
        Public Property Intercalar2P As Date = SemData
        Public Property Intercalar3P As Date = SemData
        Public Property Bloquear1P As Boolean
        Public Property Bloquear2P As Boolean
        Public Property Bloquear3P As Boolean
        Public Property Bloquear1PIntercalar As Boolean
        Public Property Bloquear2PIntercalar As Boolean
        Public Property Bloquear3PIntercalar As Boolean
        Public Property BloquearSinteses1P As Boolean
        Public Property BloquearSinteses2P As Boolean
        Public Property BloquearSinteses3P As Boolean
        Public Property BloquearSinteses1PIntercalar As Boolean
        Public Property BloquearSinteses2PIntercalar As Boolean
        Public Property BloquearSinteses3PIntercalar As Boolean
        Public Property Publicar1P As Boolean
        Public Property Publicar2P As Boolean
        Public Property Publicar3P As Boolean
        Public Property Publicar1PIntercalar As Boolean
        Public Property Publicar2PIntercalar As Boolean
        Public Property Publicar3PIntercalar As Boolean
        Public Property PublicarSinteses1P As Boolean
        Public Property PublicarSinteses2P As Boolean
        Public Property PublicarSinteses3P As Boolean
        Public Property PublicarSintesesIntercalares1P As Boolean
        Public Property PublicarSintesesIntercalares2P As Boolean
        Public Property PublicarSintesesIntercalares3P As Boolean
        Public Property UsaProposta As Boolean
        Public Property Intervalos As New List(Of ConfigIntervalo)

        ''' <summary>True while a term's start or end is still unset.</summary>
        Public Function VerificaSeTemDatasPeriodosPorConfigurar() As Boolean
            Return {Inicio1P, Fim1P, Inicio2P, Fim2P, Inicio3P, Fim3P}.Any(Function(d) d.Date <= SemData)
        End Function

        ''' <summary>A span of days of the school year in which marks may be entered.</summary>
        Public Class ConfigIntervalo
            Public Property GUID As String
            Public Property AnoLectivo As Integer
            Public Property NomeIntervalo As String
            Public Property NomeIntervaloReduzido As String
            Public Property Inicio As Date
            Public Property Termo As Date
            Public Property Ordem As Integer
        End Class
    End Class

    ''' <summary>
    ''' The evaluation settings of a class whose school year is organised in periods of its own
    ''' (semesters, ...): the organisation, its periods and each period's locks and publication.
    ''' </summary>
    Public Class ConfigTurmaAvaliacaoSemestres
        Public Property IdOrganizacao As Integer
        Public Property UsaProposta As Boolean
        Public Property Periodos As New List(Of OrganizacaoPeriodo)
        Public Property ConfigExtra As New List(Of ConfigComplementarPeriodos)

        ''' <summary>An organisation is set and it has periods.</summary>
        Public Function IsOrganizacaoValida() As Boolean
            Return IdOrganizacao > 0 AndAlso Periodos IsNot Nothing AndAlso Periodos.Count > 0
        End Function

        ''' <summary>Adds the period's settings (nothing locked or published) unless it has them.</summary>
        Public Sub AddToConfigExtraIfNotExists(idPeriodo As Integer)
            If ConfigExtra Is Nothing Then ConfigExtra = New List(Of ConfigComplementarPeriodos)
            If Not ConfigExtra.Any(Function(x) x.IdPeriodo = idPeriodo) Then ConfigExtra.Add(New ConfigComplementarPeriodos With {.IdPeriodo = idPeriodo})
        End Sub

        ''' <summary>Marks the period with that id as the only active one and returns it (Nothing when absent).</summary>
        Public Function SetAndGetAtivo(idPeriodoAtivo As Integer) As OrganizacaoPeriodo
            If Periodos Is Nothing Then Return Nothing
            For Each p In Periodos
                p.Ativo = p.Id = idPeriodoAtivo
            Next
            Return Periodos.FirstOrDefault(Function(p) p.Ativo)
        End Function

        ''' <summary>What is locked and published in one period.</summary>
        Public Class ConfigComplementarPeriodos
            Public Property IdPeriodo As Integer
            Public Property Bloquear As Boolean
            Public Property BloquearSinteses As Boolean
            Public Property Publicar As Boolean
            Public Property PublicarSinteses As Boolean
            ''' <summary>From this moment the proposals of the period are locked; Nothing when never.</summary>
            Public Property BloquearPropostasData As Date?
        End Class
    End Class

    ''' <summary>The lesson-summary settings of a class.</summary>
    Public Class ConfigTurmaSumario
        Public Property MinutosTempoLectivo As Integer
        Public Property CalculaAulasPelosSumarios As Boolean
        Public Property CalcularFaltasCEFPorCurso As Boolean
        Public Property PublicarSumariosFuturos As Boolean
        Public Property PermitirSumariosSemNumeracao As Boolean
        Public Property RecuperacaoFaltasContaParaLimites As Boolean
        Public Property SumarioRestritoAoHorario As Boolean
        Public Property SumarioNaoLectivoRestritoAoHorario As Boolean
        Public Property NumMinutos As Integer
        Public Property NumMinutosFaltas As Integer
        Public Property NumMinutosFazerSumario As Integer
        Public Property NumMinutosFazerSumarioPontualidade As Integer
        Public Property NumMinutosFazerSumarioAntesDoTempo As Integer
        Public Property ValidaIpsExternos As Boolean
        ''' <summary>The guardians get an e-mail about their child's unexcused absences.</summary>
        Public Property PermitirEnvioEmailComFaltas As Boolean
    End Class

    ''' <summary>The class's kind (financed, PIEF).</summary>
    Public Class ConfigTipologiaTurma
        Public Property TurmaFinanciada As Boolean
        Public Property TurmaPIEF As Boolean
    End Class

    ''' <summary>What the class director may do for the students.</summary>
    Public Class ConfigTurmaAluno
        Public Property DTEditaFaltas As Boolean
        Public Property CriarHorarioAtendimentoDT As Boolean
        ''' <summary>The class director's own address is shown to the guardians (and sends the absence e-mails).</summary>
        Public Property EmailDTDisponivel As Boolean
    End Class

    ''' <summary>The questionnaire that characterises the class.</summary>
    Public Class ConfigTurmaCaracterizacao
        Public Property Questionario As String
    End Class

    ''' <summary>The behaviour grades used in the class.</summary>
    Public Class ConfigTurmaComportamento
        Public Property Graus As List(Of GrauComportamento)

        Public Class GrauComportamento
            Public Property Grau As Integer
            Public Property Positiva As Boolean
        End Class
    End Class

    ''' <summary>Printing settings of the class.</summary>
    Public Class ConfigTurmaImpressao
        Public Property DT As String
    End Class

    ''' <summary>Whether the class uses SMS.</summary>
    Public Class ConfigTurmaSMS
        Public Property UsaSMS As Boolean
    End Class

    ''' <summary>The class plan settings.</summary>
    Public Class ConfigTurmaPlano
    End Class

    ''' <summary>The class's statistics settings.</summary>
    Public Class ConfigTurmaEstatistica
    End Class

    ''' <summary>The expected-lessons settings of the class.</summary>
    Public Class ConfigTurmaPrevistas
    End Class

End Namespace
