' Holds the plain data for questionnaires: answers, questions with their answer type and options,
' and sections that own an ordered list of questions. Section builders create questions through
' the QPergunta constructor chain, give them the section's name as their Seccao, and then may
' replace the answer type and options on the returned instance. Question order is kept only in
' each question's Ordem value, and the list follows it only after Reorder. A question with empty
' text can still be shown, because GetTextoPerguntaOuSeccao then falls back to the section name.
Namespace Global.InovarDal.QuestionariosCommonObjects


#Region "QRespostas"
    Public Class QResposta
        Public Property ID As String
        Public Property ValorText As String
        Public Property ValorTextoLivre As String
        ''' <summary>
        ''' Set to the local clock when the object is built, so a new answer is stamped with its
        ''' creation time unless the caller overwrites it.
        ''' </summary>
        Public Property Data As Date = Date.Now
        Public Property IDUtilizador As Integer
    End Class
#End Region

#Region "Perguntas"

    ''' <summary>
    ''' Objeto que encapsula uma pergunta e as respostas associadas
    ''' </summary>
    Public Class QPerguntaComRespostas
        Public Property Pergunta As QPergunta
        ''' <summary>
        ''' Not initialised here, so it stays Nothing until a caller assigns a list.
        ''' </summary>
        Public Property Respostas As List(Of QResposta)
    End Class

    Public Class QPergunta

        Public Property Seccao As String
        Public Property ID As String
        Public Property Texto As String
        Public Property ToolTip As String


        Public Property TipoDeResposta As QTipoDeResposta
        Public Property OpcoesDeResposta As List(Of QOpcaoResposta)

        Public Property Ordem As Integer
        Public Property Ativo As Boolean = True

        Public Property RespostaObrigatoria As Boolean
        Public Property IncluirSeparador As Boolean

        Public Property Bloqueada As Boolean = False
        Public Property PodeSerApagado As Boolean
        Public Property PodeSerDesativada As Boolean

        Public Property RegistosDistintosPorUtilizador As Boolean = False
        Public Property PodeSerRespondida As Boolean = True
        Public Property PodeSerEditada As Boolean = True
        Public Property PodeAlterarSeccao As Boolean = True

        Public Property DisponivelImpressoes As Boolean = True
        ''' <summary>
        ''' False prints the answers without the question's text.
        ''' </summary>
        Public Property MostrarTextoImpressoes As Boolean = True

        ''' <summary>
        ''' Starts as an empty list rather than Nothing, so callers can add profiles straight away.
        ''' </summary>
        Public Property PerfisAutorizadosEdicao As New List(Of QTipoUtilizador)

        ''' <summary>
        ''' Defaults set here are the base for the other constructors. The (ordem, texto) overload
        ''' then switches the type from Texto to Texto_LivreSimples.
        ''' </summary>
        Public Sub New()
            RespostaObrigatoria = False
            PodeSerApagado = True
            PodeSerDesativada = True
            OpcoesDeResposta = New List(Of QOpcaoResposta)
            TipoDeResposta = QTipoDeResposta.Texto
        End Sub
        ''' <summary>
        ''' A free-text question with the given order and text.
        ''' </summary>
        Public Sub New(ByVal ordem As Integer, ByVal texto As String)
            Me.New()
            Me.Ordem = ordem
            Me.Texto = texto
            TipoDeResposta = QTipoDeResposta.Texto_LivreSimples
        End Sub
        Public Sub New(ByVal id As String, ByVal ordem As Integer, ByVal texto As String, ByVal seccao As String)
            Me.New(ordem, texto)
            Me.ID = id
            Me.Seccao = seccao
        End Sub
        Public Function GetTextoPerguntaOuSeccao() As String
            ' An empty or null Texto falls back to the section name. This lets a section with one
            ' untitled question be asked by its own name.
            Return If(String.IsNullOrEmpty(Texto), Seccao, Texto)
        End Function
        Public Shared Function FormatTextoObrigatorio(ByVal texto As String) As String
            ' Appends a marker for a required question, for example "Idade" becomes "Idade * ".
            Return texto & " * "
        End Function
        Public Function FormatTextoObrigatorio() As String
            If RespostaObrigatoria Then
                Return FormatTextoObrigatorio(Texto)
            Else
                ' A question that is not required returns its text unchanged, with no marker.
                Return Me.Texto
            End If
        End Function
    End Class

    Public Class QOpcaoResposta
        Public Property ID As String
        Public Property Valor As String
        Public Property AceitaTextoLivre As Boolean = False
        Public Property Ordem As Integer = 0

        ''' <summary>
        ''' The other overloads chain here, with AceitaTextoLivre False and Ordem 0 when these are
        ''' not given.
        ''' </summary>
        Public Sub New(ByVal id As String, ByVal texto As String, ByVal aceitaTextoLivre As Boolean, ByVal ordem As Integer)
            Me.ID = id
            Me.Valor = texto
            Me.AceitaTextoLivre = aceitaTextoLivre
            Me.Ordem = ordem
        End Sub
        Public Sub New(ByVal id As String, ByVal texto As String, ByVal aceitaTextoLivre As Boolean)
            Me.New(id, texto, aceitaTextoLivre, 0)
        End Sub
        Public Sub New(ByVal id As String, ByVal texto As String, ByVal ordem As Integer)
            Me.New(id, texto, False, ordem)
        End Sub
        Public Sub New(ByVal id As String, ByVal texto As String)
            Me.New(id, texto, False, 0)
        End Sub

        ''' <summary>
        ''' IDs come from position, starting at 1: {"A", "B"} gives options with IDs "1" and "2".
        ''' Ordem stays 0 and free text is off for each option. An empty sequence gives an empty
        ''' list.
        ''' </summary>
        Public Shared Function GetOpcoesFromTexto(ByVal opcoes As IEnumerable(Of String)) As List(Of QOpcaoResposta)
            Dim r As New List(Of QOpcaoResposta)
            Dim idx = 0
            For Each opcao As String In opcoes
                idx = idx + 1
                Dim qOpcao As New QOpcaoResposta(id:=idx.ToString(), texto:=opcao)
                r.Add(qOpcao)
            Next
            Return r
        End Function
    End Class

#End Region


#Region "Seccao"
    Public Class QSeccao
        Public Property ID As String
        Public Property Nome As String
        ''' <summary>
        ''' Initialised to an empty list so AddPergunta and Max work on a freshly built section.
        ''' </summary>
        Public Property Perguntas As List(Of QPergunta) = New List(Of QPergunta)
        Public Property Ordem As Integer
        Public Property IsReadonly As Boolean = False

        ''' <summary>
        ''' When updateOrdem is set, the question goes after the current highest order. Existing
        ''' orders 1 and 3 give 4, and an empty section gives 1. Otherwise the caller's Ordem is
        ''' kept. Duplicate orders or IDs are added as given. The same instance is returned,
        ''' changed, so builders can keep adjusting it.
        ''' </summary>
        Public Function AddPergunta(ByVal p As QPergunta, ByVal updateOrdem As Boolean) As QPergunta
            Dim ordem = p.Ordem
            If updateOrdem Then
                ordem = 1
                If Perguntas.Any Then
                    ordem = Perguntas.Max(Function(x) x.Ordem) + 1
                End If
            End If
            p.Ordem = ordem
            Perguntas.Add(p)
            Return p
        End Function

        ''' <summary>
        ''' Adds a free-text question of this section.
        ''' </summary>
        Public Function AddPergunta(ByVal id As String, ByVal ordem As Integer, ByVal texto As String) As QPergunta
            ' The question takes this section's Nome as its Seccao, so Nome must be set before
            ' calling. The builders set it in their With initialiser first.
            Return AddPergunta(New QPergunta(id, ordem, texto, Nome), False)
        End Function

        ''' <summary>
        ''' A section with one free-text question (texto may be empty: the section's name asks it).
        ''' </summary>
        Public Shared Function BuildSeccaoComPergunta(ByVal ordem As Integer, ByVal nome As String, ByVal texto As String, ByVal id As String, ByVal idPergunta As String) As QSeccao
            Dim s As New QSeccao With {.ID = id, .Nome = nome, .Ordem = ordem}
            s.AddPergunta(idPergunta, 1, texto)
            Return s
        End Function

        ''' <summary>
        ''' A section with one yes/no question; texto says what to detail, in free text, on "Sim".
        ''' </summary>
        Public Shared Function BuildSeccaoComPerguntaComSimNao(ByVal ordem As Integer, ByVal nome As String, ByVal texto As String, ByVal id As String, ByVal idPergunta As String, ByVal isReadonly As Boolean) As QSeccao
            Dim s As New QSeccao With {.ID = id, .Nome = nome, .Ordem = ordem, .IsReadonly = isReadonly}
            Dim p = s.AddPergunta(idPergunta, 1, texto)
            ' The question starts as free text from the constructor chain; here its type and
            ' options are replaced. Only "Sim" (order 1) accepts free text; "Não" is order 2.
            p.TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros
            p.OpcoesDeResposta = New List(Of QOpcaoResposta) From {New QOpcaoResposta("1", "Sim", True, 1), New QOpcaoResposta("2", "Não", 2)}
            Return s
        End Function

        Public Shared Function BuildSeccaoComPerguntaComSimNaoReadonly(ByVal ordem As Integer, ByVal nome As String, ByVal id As String, ByVal idPergunta As String, ByVal isReadonly As Boolean) As QSeccao
            ' Passes empty text, so the question is shown by the section's name through
            ' GetTextoPerguntaOuSeccao.
            Return BuildSeccaoComPerguntaComSimNao(ordem, nome, "", id, idPergunta, isReadonly)
        End Function

        ''' <summary>
        ''' A section with one free-text question and a second one, textoObs, for remarks (its ID is
        ''' idPergunta followed by "_OBS").
        ''' </summary>
        Public Shared Function BuildSeccaoComPerguntaComObs(ByVal ordem As Integer, ByVal nome As String, ByVal texto As String, ByVal id As String, ByVal idPergunta As String, ByVal textoObs As String) As QSeccao
            Dim s = BuildSeccaoComPergunta(ordem, nome, texto, id, idPergunta)
            ' Explicit order 2 places the remarks question after the main one, which has order 1.
            s.AddPergunta(idPergunta & "_OBS", 2, textoObs)
            Return s
        End Function

        Public Sub Reorder()
            ' Builds a new list sorted by ascending Ordem and swaps it in. Questions with equal
            ' Ordem keep their insertion order, and a reference to the old list keeps its old
            ' order.
            Perguntas = (From p In Perguntas Order By p.Ordem).ToList
        End Sub
    End Class
#End Region


End Namespace
