Imports ServiceStack.DataAnnotations

''' <summary>
''' Base of the OrmLite models of the data-access layer: the generated key and who created and last
''' changed the row. Setting User stamps the row with the user (and IP) that saves it.
''' </summary>
Public Class OrmBase
    <PrimaryKey, AutoIncrement>
    Public Property Id As Integer
    Public Property CreatedBy As String
    Public Property CreatedOn As Date?
    Public Property ModifiedBy As String
    Public Property ModifiedOn As Date?

    ''' <summary>Not stored yet (Id 0).</summary>
    Public ReadOnly Property IsNew As Boolean
        Get
            Return Id = 0
        End Get
    End Property

    ''' <summary>
    ''' A row not stored yet (Id 0) gets Created*, every save gets Modified*. Write-only, so OrmLite
    ''' maps no column to it.
    ''' </summary>
    Public WriteOnly Property User As String
        Set(value As String)
            If Id = 0 Then
                CreatedBy = value
                CreatedOn = Now
            End If
            ModifiedBy = value
            ModifiedOn = Now
        End Set
    End Property
End Class

''' <summary>
''' A model whose rows are deleted softly: DeletedOn set means deleted, and readers leave the row out.
''' </summary>
Public Class OrmBaseWithStatus
    Inherits OrmBase
    Public Property DeletedBy As String
    Public Property DeletedOn As Date?
End Class
