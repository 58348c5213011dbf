Namespace Chat

    ''' <summary>A question put to the warehouse chat.</summary>
    Public Class ChatRequest
        Public Property Mensagem As String
    End Class

    ''' <summary>
    ''' Texto has the value 0, so a new ChatResponse reports Tipo = Texto until another type is set.
    ''' </summary>
    Public Enum ChatResponseType
        Texto
        Grafico
        Tabela
        MultiElemento
        Erro
    End Enum

    ''' <summary>An answer of the warehouse chat: text, and a chart or a table, with follow-up suggestions.</summary>
    Public Class ChatResponse
        Public Property Tipo As ChatResponseType
        Public Property TextoResposta As String
        Public Property Erro As String
        Public Property DadosGrafico As ChatGrafico
        Public Property DadosTabela As ChatTabela
        ''' <summary>
        ''' Created empty with each response, so Sugestoes is never Nothing on a new instance, while
        ''' DadosGrafico and DadosTabela stay Nothing until assigned.
        ''' </summary>
        Public Property Sugestoes As New List(Of String)
    End Class

    ''' <summary>What the warehouse holds, for the chat's front end.</summary>
    Public Class ChatContexto
        Public Property AnoLetivo As Integer
        Public Property TotalAlunos As Integer
        Public Property TotalTurmas As Integer
        Public Property Disciplinas As New List(Of String)
        Public Property Turmas As New List(Of String)
        Public Property PeriodosDisponiveis As New List(Of String)
    End Class

    ''' <summary>
    ''' Barra is 0 and thus the default chart type of a new ChatGrafico.
    ''' </summary>
    Public Enum ChatGraficoTipo
        Barra
        Pie
        Donut
    End Enum

    Public Class ChatGrafico
        Public Property Titulo As String
        Public Property TipoGrafico As ChatGraficoTipo
        Public Property Labels As New List(Of String)
        Public Property Datasets As New List(Of ChatGraficoDataset)
    End Class

    Public Class ChatGraficoDataset
        Public Property Nome As String
        Public Property Dados As New List(Of Double)
        Public Property Cor As String
    End Class

    Public Class ChatTabela
        Public Property Titulo As String
        Public Property Colunas As New List(Of ChatTabelaColuna)
        ''' <summary>
        ''' Each row is a dictionary of string to string, so numeric values travel as text.
        ''' </summary>
        Public Property Linhas As New List(Of Dictionary(Of String, String))
        ''' <summary>
        ''' TotalLinhas is stored apart from Linhas, so it can report a count other than the rows
        ''' held.
        ''' </summary>
        Public Property TotalLinhas As Integer
    End Class

    Public Class ChatTabelaColuna
        Public Property Nome As String
        Public Property Chave As String
        ''' <summary>
        ''' Defaults to "left" when a column is created without an alignment.
        ''' </summary>
        Public Property Alinhamento As String = "left"
    End Class

End Namespace
