Namespace DALDTOs
    ''' <summary>
    ''' Esta DTO, mapeia registos que nao tiveram impacto fiscal, logo nao vao ter NIF. Implementada tambem para o caso  de alguem conseguir destruir  o SCC. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DTOExpPessoalMISIOutrosMontantes

        ''' <summary>
        ''' NIF - caso haja
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _NIFPessoal() As Integer

        ''' <summary>
        ''' Frequencia -
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _FF() As String

        ''' <summary>
        '''Classificacao de Classificacoes de despesa 
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _Classificacao() As String

        ''' <summary>
        ''' Designacao em Modelo Simplificado  Anexo B /Campo30
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _Actividade() As String

        ''' <summary>
        ''' Montante - com 2 casas decimais 
        ''' </summary>
        ''' <remarks></remarks>
        Public Property _Montante() As Double

        ''' <summary>
        ''' Copies the arguments as given. Montante is not rounded here, and being an Integer,
        ''' NIFPessoal can never be Nothing when there is no NIF.
        ''' </summary>
        Public Sub New(ByVal NIFPessoal As Integer, ByVal FF As String, ByVal Classificacao As String, ByVal Actividade As String, ByVal Montante As Double)
            _NIFPessoal = NIFPessoal
            _FF = FF
            _Classificacao = Classificacao
            _Actividade = Actividade
            _Montante = Montante
        End Sub

    End Class
End Namespace
