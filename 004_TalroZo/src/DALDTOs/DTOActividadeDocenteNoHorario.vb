' Holds one pairing of two integer keys with an activity text and the NoHorario flag; the
' constructor copies each argument into its property, and every property stays writable
' afterwards.
Namespace DALDTOs
Public Class DTOActividadeDocenteNoHorario

#Region "Propriedades"

    Public Property FK_Professor As Integer
    Public Property FK_ActividadeNaoLectiva As Integer
    Public Property Actividade As String
    Public Property NoHorario As Boolean

#End Region 'Propriedades

#Region "Construtor"

    Public Sub New(pkprofessor As Integer, pkactividadenaolectiva As Integer, actividade As String, nohorario As Boolean)
        Me.FK_Professor = pkprofessor
        Me.FK_ActividadeNaoLectiva = pkactividadenaolectiva
        Me.Actividade = actividade
        Me.NoHorario = nohorario

    End Sub

#End Region 'Construtor

End Class
End Namespace
