''' <summary>
''' The renewal forms' serial numbers of one school year: each renewal request saved gets the next number, so that
''' two printed forms never share one. Kept in the model store under "RenovacaoDeMatriculaLoger#year", as
''' RenovacaoDeMatriculaAlunoLoger keeps each student's requests.
''' </summary>
Public Class RenovacaoDeMatriculaLoger

    Private Const Separator = "#"

    Public Sub New()
    End Sub

    ''' <summary>The year's counter as stored; a year with none starts at 0 (its first number is 1).</summary>
    Public Sub New(ByVal anoLetivo As Integer)
        Me.AnoLetivo = anoLetivo
        Dim current = NewModelPersistence.DeSerializeModel(Of RenovacaoDeMatriculaLoger)(GetKey())
        If current IsNot Nothing Then Me.UltimoNumeroDeSerie = current.UltimoNumeroDeSerie
    End Sub

    ' Ano Letivo: ex. 2014 para o ano letivo 2014/2015
    Property AnoLetivo As Integer

    ' O último número de série atribuído no ano
    Property UltimoNumeroDeSerie As Integer

    Private Function GetKey() As String
        Return [GetType]().Name & Separator & AnoLetivo
    End Function

    ''' <summary>The next serial number of the year (the last one plus one); Save keeps it.</summary>
    Public Function GetNextID() As Integer
        UltimoNumeroDeSerie += 1
        Return UltimoNumeroDeSerie
    End Function

    Public Sub Save()
        NewModelPersistence.SerializeModel(Of RenovacaoDeMatriculaLoger)(Me, GetKey())
    End Sub

End Class
