' Holds one row of per-discipline results: a year, a discipline code and name, integer marks N10,
' N11 and N12, CIF, F1, F2, Final and FinalA, the text fields Averb and CC, and a linked
' DisciplinaENE object. Nothing is computed or checked; the constructor only copies its arguments.
Imports InovarDal.DALENSINOBASICO

Namespace DALDTOs
Public Class DTORegistoENESParaHabilitacoes
    Public Property Ano As Integer
    Public Property CodDisc As String
    Public Property NomeDisc As String
    Public Property N10 As Integer
    Public Property N11 As Integer
    Public Property N12 As Integer
    Public Property CIF As Integer
    Public Property Averb As String
    Public Property F1 As Integer
    Public Property F2 As Integer
    Public Property Final As Integer
    Public Property FinalA As Integer
    Public Property CC As String
    Public Property Disc As DisciplinaENE

    ''' <summary>
    ''' Each parameter has the same name as its property and shadows it, so every assignment needs
    ''' Me.
    ''' </summary>
    Sub New(Ano As Integer, CodDisc As String, NomeDisc As String, N10 As Integer, N11 As Integer, N12 As Integer, CIF As Integer,
            Averb As String, F1 As Integer, F2 As Integer, [Final] As Integer, FinalA As Integer, CC As String, Disc As DisciplinaENE)
        Me.Ano = Ano
        Me.CodDisc = CodDisc
        Me.NomeDisc = NomeDisc
        Me.N10 = N10
        Me.N11 = N11
        Me.N12 = N12
        Me.CIF = CIF
        Me.Averb = Averb
        Me.F1 = F1
        Me.F2 = F2
        ' The brackets only escape the identifier, so [Final] still means the parameter named
        ' Final.
        Me.Final = [Final]
        Me.FinalA = FinalA
        Me.CC = CC
        Me.Disc = Disc
    End Sub
End Class
End Namespace
