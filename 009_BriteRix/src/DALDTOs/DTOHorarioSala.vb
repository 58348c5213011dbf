Namespace DALDTOs
    ''' <summary>
    ''' A room for the timetables.
    ''' </summary>
    Public Class DTOHorarioSala

        Public Property PK_Sala As Integer
        Public Property Sala As String
        Public Property Abreviatura As String

        ''' <summary>
        ''' Stores the key, full name and abbreviation as passed. Sala and Abreviatura are
        ''' independent strings, and either may be Nothing or empty.
        ''' </summary>
        Public Sub New(ByVal PK_Sala As Integer, ByVal Sala As String, ByVal Abreviatura As String)
            Me.PK_Sala = PK_Sala
            Me.Sala = Sala
            Me.Abreviatura = Abreviatura
        End Sub

    End Class
End Namespace
