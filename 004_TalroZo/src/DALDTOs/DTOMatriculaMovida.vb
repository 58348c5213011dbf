' Records an enrolment that was moved to another school, with the school's name, type and code,
' the school year and the date of the change.
Namespace DALDTOs
Public Class DTOMatriculaMovida
    Public Property PK_MatriculaTransferida As Integer
    Public Property FK_Matricula As Integer
    Public Property NomeEscola As String
    Public Property DataSituacao As DateTime
    Public Property TipoEscola As Integer
    Public Property AnoLetivo As Integer
    Public Property CodEscolaMISI As String

    ''' <summary>
    ''' This constructor leaves every property at its default (0, `Nothing`, `DateTime.MinValue`),
    ''' so the values must be set afterwards.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' `data` is stored in `DataSituacao` and `idTipoEscolas` in `TipoEscola`. The other arguments
    ''' map to the properties with matching names.
    ''' </summary>
    Public Sub New(ByVal pkMatriculaTransferida As Integer, ByVal fkMatricula As Integer, ByVal nomeEscola As String, data As DateTime, idTipoEscolas As Integer, anoLetivo As Integer, codEscolaMISI As String)

        Me.PK_MatriculaTransferida = pkMatriculaTransferida
        Me.FK_Matricula = fkMatricula
        Me.NomeEscola = nomeEscola
        Me.DataSituacao = data
        Me.TipoEscola = idTipoEscolas
        Me.AnoLetivo = anoLetivo
        Me.CodEscolaMISI = codEscolaMISI
    End Sub
End Class
End Namespace
