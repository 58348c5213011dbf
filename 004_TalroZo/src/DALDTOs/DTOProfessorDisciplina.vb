' Holds one professor's record: two integer keys, the professor's name, an Inicio to Termo date
' range and an Activo flag, all set by the constructor.
Namespace DALDTOs
Public Class DTOProfessorDisciplina
    Public Property PK_Professor As Integer
    Public Property PK_OfertaProfessor As Integer
    Public Property Professor As String
    Public Property Inicio As Date
    Public Property Termo As Date
    Public Property Activo As Boolean

    Public Sub New(pkprofessor As Integer, pkofertaprofessor As Integer, professor As String, inicio As Date, termo As Date, activo As Boolean)
        PK_Professor = pkprofessor
        PK_OfertaProfessor = pkofertaprofessor
        ' Me. separates each property from the parameter of the same name, since VB ignores case.
        Me.Professor = professor
        Me.Inicio = inicio
        Me.Termo = termo
        Me.Activo = activo
    End Sub
End Class
End Namespace
