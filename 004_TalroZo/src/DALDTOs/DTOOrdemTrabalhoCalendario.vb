Namespace DALDTOs
''' <summary>
''' One agenda item of the meetings' calendar of a moment and school year, for one level.
''' </summary>
Public Class DTOOrdemTrabalhoCalendario
    Public Property PK_CalendarioReunioesOrdemTrabalho As Integer
    Public Property OrdemTrabalho As String
    Public Property FK_Nivel As Integer
    Public Property AnoLectivo As Integer
    Public Property Fk_CalendarioMomento As Integer

    ''' <summary>
    ''' The regular table's level column, so that a list read by column names fills FK_Nivel.
    ''' </summary>
    Public Property Fk_NivelEnsino As Integer
        Get
            Return FK_Nivel
        End Get
        Set(value As Integer)
            FK_Nivel = value
        End Set
    End Property
End Class
End Namespace
