' Holds one monthly INSS file for a school: its key, the school key, year, month, the entity's
' NISS and the line DTOs that make up its values.
Namespace DALDTOsPESSOAL
Public Class DTOFicheiroINSS

    Public Property _PKFicheiroINSS As Integer
    Public Property _FKEscola As Integer
    Public Property _AnoFicheiro As Integer
    Public Property _MesFicheiro As Integer
    Public Property _NISSEntidade As String
    Public Property _FicheiroINSSValores As List(Of DTOLinhaFicheiroINSS)

    ''' <summary>
    ''' Assigns each argument to its property unchanged. The list reference is stored rather than
    ''' copied, so later changes to the caller's list show through _FicheiroINSSValores.
    ''' </summary>
    Public Sub New(PKFicheiroINSS As Integer,
                   FKEscola As Integer,
                   AnoFicheiro As Integer,
                   MesFicheiro As Integer,
                   NISSEntidade As String,
                   FicheiroINSSValores As list(of DTOLinhaFicheiroINSS))

        _PKFicheiroINSS = PKFicheiroINSS
        _FKEscola = FKEscola
        _AnoFicheiro = AnoFicheiro
        _MesFicheiro = MesFicheiro
        _NISSEntidade = NISSEntidade
        _FicheiroINSSValores = FicheiroINSSValores

    End Sub


End Class
End Namespace
