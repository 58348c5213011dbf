' Holds per-class counts of students by sex, repetition, foreign language, school offer and EM,
' plus the class's key, year and designation. Every figure is supplied by the caller, and the
' constructor only copies values without computing or cross-checking any of them.
Namespace DALDTOs
Public Class DTOCountInfoTurmas

    Public Property PkTurma As Integer
    Public Property AnoTurma As Integer
    Public Property DesignacaoTurma As String
    Public Property NMasculinos As Integer
    Public Property NFemininos As Integer
    ''' <summary>
    ''' Total is passed in on its own and is not computed from NMasculinos + NFemininos, so the two
    ''' can differ if the caller's data does.
    ''' </summary>
    Public Property Total As Integer
    Public Property NRepetentes As Integer
    Public Property NtemIngles As Integer
    Public Property NtemFrances As Integer
    Public Property NtemEspanhol As Integer
    Public Property NtemAlemao As Integer

    ''' <summary>
    ''' Two-level map keyed by Integer at both levels with Integer counts. The object keeps the same
    ''' dictionary instance the caller passed, so changes made to it elsewhere show up here.
    ''' </summary>
    Public Property DCOfertaEscola As Dictionary(Of Integer, Dictionary(Of Integer, Integer))
    Public Property NtemOfertaEscola As Integer

    Public Property NtemEM As Integer

    ''' <summary>
    ''' The count nTemOfertaEscola comes before the dictionary dcOfertaEscola in the parameter list,
    ''' the reverse of the property declarations, which positional callers must respect.
    ''' </summary>
    Public Sub New(pkTurma As Integer, anoTurma As Integer, designacaoTurma As String, nMasculinos As Integer, nFemininos As Integer, total As Integer, nRepetentes As Integer, nTemIngles As Integer, nTemFrances As Integer, nTemEspanhol As Integer, nTemAlemao As Integer, nTemOfertaEscola As Integer, dcOfertaEscola As Dictionary(Of Integer, Dictionary(Of Integer, Integer)), nTemEM As Integer)
        Me.PkTurma = pkTurma
        Me.AnoTurma = anoTurma
        Me.DesignacaoTurma = designacaoTurma
        Me.NMasculinos = nMasculinos
        Me.NFemininos = nFemininos
        Me.Total = total
        Me.NRepetentes = nRepetentes
        Me.NtemIngles = nTemIngles
        Me.NtemFrances = nTemFrances
        Me.NtemEspanhol = nTemEspanhol
        Me.NtemAlemao = nTemAlemao
        Me.NtemOfertaEscola = nTemOfertaEscola
        Me.DCOfertaEscola = dcOfertaEscola
        Me.NtemEM = nTemEM
    End Sub

End Class
End Namespace
