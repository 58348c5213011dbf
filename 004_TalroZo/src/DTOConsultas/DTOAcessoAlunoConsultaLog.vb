' Mutable holders for access-log query results: a full entry has a log type, login and IP, plus a
' nested simple record with user, date and access count.
Namespace DTOConsultas
    Public Class DTOAcessoAlunoConsultaLogSimples
        Public Property IdAluno As Integer

        Public Property DescricaoUtilizador As String

        Public Property Data As DateTime

        ''' <summary>
        ''' Set on its own, apart from Data; nothing keeps the two in step.
        ''' </summary>
        Public Property DataFormatada As String

        Public Property Acessos As Integer

    End Class

    Public Class DTOAcessoAlunoConsultaLog
        Public Property Tipo As TipoLog

        Public Property Login As String

        Public Property Ip As String

        Public Property Detalhe As DTOAcessoAlunoConsultaLogSimples

    End Class
End Namespace
