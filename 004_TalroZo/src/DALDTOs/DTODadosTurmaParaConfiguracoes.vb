' Groups the route, year, school key and class name that identify a class for configuration
' screens, filled once by the constructor.
Namespace DALDTOs
Public Class DTODadosTurmaParaConfiguracoes

    Public Property Percurso As String
    ''' <summary>
    ''' Ano is a String here, so no numeric range is enforced.
    ''' </summary>
    Public Property Ano As String
    Public Property PK_Escola As Integer
    Public Property Turma As String


    Public Sub New(percurso As String, ano As String, pkEscola As Integer, turma As String)
        Me.Percurso = percurso
        Me.Ano = ano
        Me.PK_Escola = pkEscola
        Me.Turma = turma
    End Sub

End Class
End Namespace
