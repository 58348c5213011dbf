Namespace DTOConsultas
    ''' <summary>
    ''' Plain data carrier with no validation; string properties stay Nothing until set, integers
    ''' default to zero.
    ''' </summary>
    Public Class RecursoSumario
        ''' <summary>
        ''' Identificador  
        ''' </summary>
        Public Property Id As Integer
        ''' <summary>
        ''' Tipo de recurso
        ''' </summary>
        Public Property TipoRecurso As Integer

        ''' <summary>
        ''' Nome ficheiro
        ''' </summary>
        Public Property NomeFicheiro As String

        ''' <summary>
        ''' Texto descritivo do recurso
        ''' </summary>
        Public Property Descricao As String


        Public Property Link As String
    End Class
End Namespace
