''' <summary>
''' A textbook adopted for a school year, as listed to students and guardians.
''' </summary>
Public Class Manual
    Public Property IDManual As Integer
    Public Property IDManualAnoLetivo As Integer
    Public Property IDEscola As Integer
    Public Property AnoLectivo As Integer
    Public Property AnoEscolar As Integer
    Public Property Disciplina As String
    Public Property Titulo As String
    Public Property Autores As String
    Public Property Editora As String
    Public Property ISBN As String
    Public Property Preco As Double
End Class

Namespace Models

    ''' <summary>
    ''' A textbook of the catalogue with its adoption by a school for a school year.
    ''' </summary>
    Public Class Manual
        Public Property IDManual As Integer
        Public Property ID_ManualEscolarAnoLetivo As Integer
        Public Property IDEscola As Integer
        Public Property AnoLetivo As Integer
        Public Property Fk_AnoEscolar As Integer
        ''' <summary>The school year the textbook is written for (that of the catalogue).</summary>
        Public Property Fk_AnoEscolarRef As Integer
        Public Property Codigo As String
        Public Property Disciplina As String
        Public Property Titulo As String
        Public Property Autores As String
        Public Property Editora As String
        Public Property ISBN As String
        Public Property Preco As Double
        Public Property PrecoStr As String
        Public Property Disponivel As Boolean
        Public Property Ativo As Boolean
        Public Property Profissional As Boolean
        Public Property Recorrente As Boolean
        Public Property UnidadesIniciais As Integer
    End Class

End Namespace
