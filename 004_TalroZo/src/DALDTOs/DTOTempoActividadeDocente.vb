' Holds one timed activity slot, filled property by property because no constructor is declared.
' Strings start as "" rather than Nothing, the integer keys start at 0, and SumarioNormal starts
' True.
Namespace DALDTOs
Public Class DTOTempoActividadeDocente

#Region "Propriedades"

    Public Property Tempo As Integer

    Public Property Inicio As String = ""
    Public Property Fim As String = ""
    Public Property Actividade As String = ""
    Public Property PK_Turma As Integer
    Public Property PK_Disciplina As Integer
    Public Property PK_TempoLectivo As Integer
    Public Property SumarioNormal As Boolean = True
    Public Property PK_ActividadeNaoLectiva As Integer
    Public Property PK_OfertaTurno As Integer
    Public Property HoraInicio As String = ""
    Public Property HoraTermo As String = ""

#End Region 'Propriedades

End Class
End Namespace
