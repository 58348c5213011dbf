' Plain data holder for one employee absence entry with no logic of its own. Instances are either
' built empty and filled property by property, or built in one step by the full constructor.
Namespace Pessoal
Public Class DespacharFaltasDiretor

    Public Property PKFaltaFuncionario As Integer
    Public Property NumeroProcesso As Integer
    Public Property NomeFuncionario As String
    Public Property Docente As Boolean
    Public Property DiaFalta As Date
    Public Property TemposHoras As Integer
    Public Property DescricaoFalta As String


    ''' <summary>
    ''' The empty constructor leaves every property at its type default until a caller assigns it.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies each argument into its matching property. Me. is required because each parameter
    ''' shares its property's name and hides it.
    ''' </summary>
    Public Sub New(PKFaltaFuncionario As Integer, NumeroProcesso As Integer, NomeFuncionario As String, Docente As Boolean, DiaFalta As Date, TemposHoras As Integer, DescricaoFalta As String)
        Me.PKFaltaFuncionario = PKFaltaFuncionario
        Me.NumeroProcesso = NumeroProcesso
        Me.NomeFuncionario = NomeFuncionario
        Me.Docente = Docente
        Me.DiaFalta = DiaFalta
        Me.TemposHoras = TemposHoras
        Me.DescricaoFalta = DescricaoFalta
    End Sub

End Class


End Namespace
