' Bundles a student's school, name, identifier, Processo number and Ano with document bytes, a
' file name and a TransferenciaNaNuvem.DTOTransactions object.
Namespace DALDTOs
Public Class DTOAlunosDisponiveisEImportados
    Public Property Escola As String
    Public Property Nome As String
    Public Property NumIdent As String
    Public Property Processo As Integer
    Public Property Docs As List(Of Byte())
    Public Property NomeFicheiro As String
    Public Property Ficheiro As MilaLiaWS.TransferenciaNaNuvem.DTOTransactions
    Public Property Ano As String

    Public Sub New(Escola As String, Nome As String, NumIdent As String, Processo As Integer, Docs As List(Of Byte()), NomeFicheiro As String, ficheiro As MilaLiaWS.TransferenciaNaNuvem.DTOTransactions, Ano As String)
        Me.Escola = Escola
        Me.Nome = Nome
        Me.NumIdent = NumIdent
        Me.Processo = Processo
        ' The list is stored by reference, so later changes the caller makes to that list also
        ' show through Docs.
        Me.Docs = Docs
        Me.NomeFicheiro = NomeFicheiro
        Me.Ficheiro = ficheiro
        Me.Ano = Ano
    End Sub
End Class
End Namespace
