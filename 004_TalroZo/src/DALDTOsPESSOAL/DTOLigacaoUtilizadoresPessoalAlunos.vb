' Pairs a staff entry (key, process number, name, teaching flag, tax number, linked user key) with
' a teacher entry (key, name, tax number, linked user key), so both sides of one link travel
' together. All members are public auto-properties that the constructor fills and that stay
' writable afterwards.
Namespace DALDTOsPESSOAL
Public Class DTOLigacaoUtilizadoresPessoalAlunos

    Property _PKPessoal As Integer
    Property _Processo As Integer
    Property _NomePessoal As String
    Property _Docente As Boolean
    Property _NifPessoal As String
    Property _FKUtilizadorPessoal As Integer

    Property _PKProfessor As Integer
    Property _NomeProfessor As String
    Property _NIFProfessor As String
    Property _FKUtilizadorProfessor As Integer

    ''' <summary>
    ''' The flag is stored exactly as the caller gives it, and nothing in this class compares the
    ''' staff and teacher values to derive it.
    ''' </summary>
    Property _Sincronizado As Boolean

    Public Sub New(ByVal PKPessoal As Integer, ByVal Processo As Integer, ByVal NomePessoal As String,
                   ByVal Docente As Boolean, ByVal NifPessoal As String, ByVal FKUtilizadorPessoal As Integer,
                   ByVal PKProfessor As Integer, ByVal NomeProfessor As String, ByVal NIFProfessor As String,
                   ByVal FKUtilizadorProfessor As Integer, ByVal Sincronizado As Boolean)
        Me._PKPessoal = PKPessoal
        Me._Processo = Processo
        Me._NomePessoal = NomePessoal
        Me._Docente = Docente
        Me._NifPessoal = NifPessoal
        Me._FKUtilizadorPessoal = FKUtilizadorPessoal

        Me._PKProfessor = PKProfessor
        Me._NomeProfessor = NomeProfessor
        Me._NIFProfessor = NIFProfessor
        Me._FKUtilizadorProfessor = FKUtilizadorProfessor

        Me._Sincronizado = Sincronizado
    End Sub

End Class
End Namespace
