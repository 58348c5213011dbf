Namespace DALDTOsSASE
''' <summary>
''' Orders the movements of a bank reconciliation as their queries do: by the cash sheet's date, then by
''' document number.
''' </summary>
Public Class ComparadorDTOReconciliacaoBancaria
    Implements IComparer(Of DTOFolhaDeCofreRecBancaria)
    Public Function Compare(ByVal x As DTOFolhaDeCofreRecBancaria, ByVal y As DTOFolhaDeCofreRecBancaria) As Integer Implements IComparer(Of DTOFolhaDeCofreRecBancaria).Compare
        Dim r As Integer = x.Data.CompareTo(y.Data)
        If r <> 0 Then Return r
        Return x.NumDoc.CompareTo(y.NumDoc)
    End Function
End Class
End Namespace
