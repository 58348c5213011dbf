Namespace DALDTOs
    ''' <summary>
    ''' 14-04-2011
    ''' Criado para ser utilizado nos serviços mais recentes
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DTOAnoLectivo
        ''' <summary>
        ''' School-year settings for one school. Each of the three terms has start, end and
        ''' intercalar end dates, plus publish and lock flags.
        ''' </summary>
        Public Property FK_Escola As Integer
        ''' <summary>
        ''' Ano and AnoLectivoTexto are set from separate arguments, and nothing in this class makes
        ''' them agree, so a year of 2010 can sit beside any label text.
        ''' </summary>
        Public Property Ano As Integer
        ''' <summary>
        ''' Nothing here checks this against the three terms.
        ''' </summary>
        Public Property PeriodoActivo As Integer
        ''' <summary>
        ''' All dates are kept as strings. No format is checked or parsed in this class.
        ''' </summary>
        Public Property P1DataInicio As String
        ''' <summary>
        ''' Nothing here requires a term's end date to come after its start date, or the terms to
        ''' follow one another in order.
        ''' </summary>
        Public Property P1DataFim As String
        Public Property P2DataInicio As String
        Public Property P2DataFim As String
        Public Property P3DataInicio As String
        Public Property P3DataFim As String
        ''' <summary>
        ''' The digit in each flag name matches the P1, P2 or P3 prefix of the dates, so
        ''' PublicarNotas2P belongs to the term bounded by P2DataInicio and P2DataFim.
        ''' </summary>
        Public Property PublicarNotas1P As Boolean
        Public Property PublicarNotas2P As Boolean
        Public Property PublicarNotas3P As Boolean
        ''' <summary>
        ''' Locking notes and locking sinteses are independent flags, so a term can have its notes
        ''' locked while its sinteses stay open, or the reverse.
        ''' </summary>
        Public Property BloquearNotas1P As Boolean
        Public Property BloquearNotas2P As Boolean
        Public Property BloquearNotas3P As Boolean
        Public Property BloquearSinteses1P As Boolean
        Public Property BloquearSinteses2P As Boolean
        Public Property BloquearSinteses3P As Boolean
        ''' <summary>
        ''' These intercalar end dates belong to the same numbered terms as the dates above. Both
        ''' constructors take them after the other term dates, not next to them.
        ''' </summary>
        Public Property P1DataFimIntercalar As String
        Public Property P2DataFimIntercalar As String
        Public Property P3DataFimIntercalar As String
        Public Property DisponivelParaConsulta As Boolean
        Public Property AnoLectivoTexto As String
        ''' <summary>
        ''' The constructors fill this from a parameter named bloqNumOrdemTurma, not a name matching
        ''' the property.
        ''' </summary>
        Public Property BloquearNumOrdemTurma As Boolean

        ''' <summary>
        ''' Positional callers must follow this parameter order. For example, anoTexto comes third
        ''' even though AnoLectivoTexto is declared near the end.
        ''' </summary>
        Public Sub New(ByVal fkEscola As Integer,
                       ByVal ano As Integer,
                       ByVal anoTexto As String,
                       ByVal periodoActivo As Integer,
                       ByVal p1DataInicio As String,
                       ByVal p1DataFim As String,
                       ByVal p2DataInicio As String,
                       ByVal p2DataFim As String,
                       ByVal p3DataInicio As String,
                       ByVal p3DataFim As String,
                       ByVal publicarNotas1P As Boolean,
                       ByVal publicarNotas2P As Boolean,
                       ByVal publicarNotas3P As Boolean,
                       ByVal bloquearNotas1P As Boolean,
                       ByVal bloquearNotas2P As Boolean,
                       ByVal bloquearNotas3P As Boolean,
                       ByVal bloquearSinteses1P As Boolean,
                       ByVal bloquearSinteses2P As Boolean,
                       ByVal bloquearSinteses3P As Boolean,
                       ByVal p1DataFimIntercalar As String,
                       ByVal p2DataFimIntercalar As String,
                       ByVal p3DataFimIntercalar As String,
                       ByVal disponivelParaConsulta As Boolean,
                       ByVal bloqNumOrdemTurma As Boolean)

            ' Each assignment writes the hidden backing field that VB generates for an
            ' auto-implemented property. All properties remain public read/write, so callers can
            ' still change any value after construction.
            _FK_Escola = fkEscola
            _Ano = ano
            ' The third argument lands here in AnoLectivoTexto, even though that property is
            ' declared near the end of the list.
            _AnoLectivoTexto = anoTexto
            _PeriodoActivo = periodoActivo
            _P1DataInicio = p1DataInicio
            _P1DataFim = p1DataFim
            _P2DataInicio = p2DataInicio
            _P2DataFim = p2DataFim
            _P3DataInicio = p3DataInicio
            _P3DataFim = p3DataFim
            ' All nine flags are Boolean and sit side by side. A positional call that swaps two of
            ' them, such as a lock flag passed where a publish flag is expected, still compiles
            ' and silently stores the wrong setting.
            _PublicarNotas1P = publicarNotas1P
            _PublicarNotas2P = publicarNotas2P
            _PublicarNotas3P = publicarNotas3P
            _BloquearNotas1P = bloquearNotas1P
            _BloquearNotas2P = bloquearNotas2P
            _BloquearNotas3P = bloquearNotas3P
            _BloquearSinteses1P = bloquearSinteses1P
            _BloquearSinteses2P = bloquearSinteses2P
            _BloquearSinteses3P = bloquearSinteses3P
            ' In this overload the intercalar dates come after the nine flags. In the shorter
            ' overload they follow p3DataFim directly, so switching overloads shifts their
            ' positions.
            _P1DataFimIntercalar = p1DataFimIntercalar
            _P2DataFimIntercalar = p2DataFimIntercalar
            _P3DataFimIntercalar = p3DataFimIntercalar
            _DisponivelParaConsulta = disponivelParaConsulta
            _BloquearNumOrdemTurma = bloqNumOrdemTurma

        End Sub

        ''' <summary>
        ''' This form omits the nine publish and lock flags. They stay False, so every term comes
        ''' out unpublished and unlocked.
        ''' </summary>
        Public Sub New(ByVal fkEscola As Integer,
                       ByVal ano As Integer,
                       ByVal anoTexto As String,
                       ByVal periodoActivo As Integer,
                       ByVal p1DataInicio As String,
                       ByVal p1DataFim As String,
                       ByVal p2DataInicio As String,
                       ByVal p2DataFim As String,
                       ByVal p3DataInicio As String,
                       ByVal p3DataFim As String,
                       ByVal p1DataFimIntercalar As String,
                       ByVal p2DataFimIntercalar As String,
                       ByVal p3DataFimIntercalar As String,
                       ByVal disponivelParaConsulta As Boolean,
                       ByVal bloqNumOrdemTurma As Boolean)

            ' The class declares only these two constructors, so no instance can be made without
            ' passing the school, year, term dates and the two trailing flags. A call with 24
            ' arguments resolves to the first overload and one with 15 to this one.
            _FK_Escola = fkEscola
            _Ano = ano
            _AnoLectivoTexto = anoTexto
            _PeriodoActivo = periodoActivo
            _P1DataInicio = p1DataInicio
            _P1DataFim = p1DataFim
            _P2DataInicio = p2DataInicio
            _P2DataFim = p2DataFim
            _P3DataInicio = p3DataInicio
            _P3DataFim = p3DataFim
            ' These three strings follow straight after p3DataFim here, because the nine Boolean
            ' flags are absent from this overload.
            _P1DataFimIntercalar = p1DataFimIntercalar
            _P2DataFimIntercalar = p2DataFimIntercalar
            _P3DataFimIntercalar = p3DataFimIntercalar
            ' Both overloads end with DisponivelParaConsulta and BloquearNumOrdemTurma in the same
            ' order, so only the flags in the middle differ between them.
            _DisponivelParaConsulta = disponivelParaConsulta
            _BloquearNumOrdemTurma = bloqNumOrdemTurma

        End Sub
    End Class
End Namespace
