' Holds a year id, a grade number and two labels, one derived from the grade.
Namespace EnsinoArtistico.DTO
Public Class Grau

    Public Property IdAno As Integer
    Public Property Grau As Integer
    Public Property Descricao As String
    Public Property DescricaoAno As String

    Public Sub New(idAno As Integer, grau As Integer, descricaoAno As String)

        Me.IdAno = idAno
        Me.Grau = grau
        ' The suffix is appended to the number, so grau 3 gives "3º".
        Descricao = grau.ToString & "º"
        Me.DescricaoAno = descricaoAno


    End Sub

End Class
End Namespace
