Namespace Global.InovarDal.QuestionariosCommonObjects
''' <summary>
''' The contract every question implements.
''' </summary>
Public Interface IEuSouUmaPergunta
    ''' <summary>
    ''' Every member takes no arguments, so each implementer must work out these results from state
    ''' it holds itself.
    ''' </summary>
    Function RespostaInvalida() As Boolean
    ''' <summary>
    ''' Returns a QPerguntaComRespostas object, unlike Pergunta, which returns a plain String.
    ''' </summary>
    Function Resposta() As QPerguntaComRespostas
    Function Pergunta() As String
    Function RespostaNula() As Boolean
    Function RegistosDistintosPorUtilizador() As Boolean
    Function PodeSerRespondida() As Boolean
End Interface
End Namespace
