' Plain data holder for one IdMatricula row, with ordem, training hours and percentage, two text
' assessment fields, an integer NotaFinal and IdSituacao.
Namespace DALDTOs
Public Class DTOAvaliacaoGlobal
    Public Property IdMatricula As Integer
    Public Property Processo As Integer
    Public Property ordem As Integer
    Public Property NomeAluno As String
    Public Property percentagemDeFormacao As Double
    Public Property horasDeFormacao As Double
    Public Property horasDeFalta As Double
    Public Property AvaliacoesAreas As String
    Public Property AvaliacoesCabula As String
    Public Property NotaFinal As Integer
    Public Property IdSituacao As Integer
    ''' <summary>
    ''' This is nullable, so a row with no finishing date holds Nothing instead of a default
    ''' DateTime.
    ''' </summary>
    Public Property dataFinalizacaoCurso As Nullable(Of DateTime)

End Class
End Namespace
