' Holds one folha de cofre row flagged by accounting validation: record key, document number,
' sheet date as text, and notes.
Namespace DALDTOsSASE
Public Class DTOValidadorFolhaCofre

    Property PK_Registo As Integer
    Property Numero_Doc As Integer
    Property Data_Folha As String
    Property Observacoes_Folha As String
    
    Public Sub New(ByVal PKRegisto As Integer, ByVal NumeroDoc As Integer, ByVal DataFolha As String, ByVal ObservacoesFolha As String)

        Me.PK_Registo = PKRegisto
        Me.Numero_Doc = NumeroDoc
        Me.Data_Folha = DataFolha
        Me.Observacoes_Folha = ObservacoesFolha

    End Sub

End Class
End Namespace
