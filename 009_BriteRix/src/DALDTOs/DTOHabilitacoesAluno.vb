Namespace DALDTOs
    ''' <summary>
    ''' A student's final qualification: subjects graded, course averages (also under Decree-Law 139), certificate and register entries.
    ''' </summary>
    Public Class DTOHabilitacoesAluno

        Public Property FK_Aluno As Integer
        Public Property Processo As Integer
        Public Property NumOrdem As Integer
        Public Property NomeAluno As String
        Public Property PK_Habilitacao As Integer
        Public Property IDMatricula As Integer
        ''' <summary>
        ''' TotalDisciplinas is a String, not a count, so it is kept and shown exactly as passed.
        ''' </summary>
        Public Property TotalDisciplinas As String
        ''' <summary>
        ''' MCD, FCT, PAP, Media and MediaAcessoES are stored as given. Nothing here computes Media
        ''' from the others, so the caller keeps them consistent.
        ''' </summary>
        Public Property MCD As Double
        Public Property FCT As Double
        Public Property PAP As Double
        Public Property Media As Double
        Public Property MediaAcessoES As Double
        ''' <summary>
        ''' The school year, certificate date and register sheet and book are strings that are never
        ''' parsed or checked.
        ''' </summary>
        Public Property AnoLectivo As String
        Public Property DataCarta As String
        Public Property TermoFolha As String
        Public Property TermoLivro As String
        ''' <summary>
        ''' The constructor replaces this initial empty list with its argument. The caller's list is
        ''' held by reference, and it is Nothing if Nothing was passed.
        ''' </summary>
        Public Property Disciplinas As New List(Of DTODisciplinasHabilitacoes)
        ''' <summary>
        ''' The three _DecLei139 values are a second set of averages beside MCD, Media and
        ''' MediaAcessoES. Both sets are kept independently, and neither is derived from the other.
        ''' </summary>
        Public Property MCD_DecLei139 As Double
        Public Property Media_DecLei139 As Double
        Public Property MediaAcessoES_DecLei139 As Double

        ''' <summary>
        ''' Assigns all twenty arguments in declaration order with no validation.
        ''' </summary>
        Public Sub New(ByVal FK_Aluno As Integer, ByVal Processo As Integer, ByVal NumOrdem As Integer, ByVal NomeAluno As String, ByVal PK_Habilitacao As Integer, ByVal IDMatricula As Integer, ByVal TotalDisciplinas As String, ByVal MCD As Double, ByVal FCT As Double, ByVal PAP As Double, ByVal Media As Double, ByVal MediaAcessoES As Double, ByVal AnoLectivo As String, ByVal DataCarta As String, ByVal TermoFolha As String, ByVal TermoLivro As String, ByVal Disciplinas As List(Of DTODisciplinasHabilitacoes), ByVal MCD_DecLei139 As Double, ByVal Media_DecLei139 As Double, ByVal MediaAcessoES_DecLei139 As Double)
            Me.FK_Aluno = FK_Aluno
            Me.Processo = Processo
            Me.NumOrdem = NumOrdem
            Me.NomeAluno = NomeAluno
            Me.PK_Habilitacao = PK_Habilitacao
            Me.IDMatricula = IDMatricula
            Me.TotalDisciplinas = TotalDisciplinas
            Me.MCD = MCD
            Me.FCT = FCT
            Me.PAP = PAP
            Me.Media = Media
            Me.MediaAcessoES = MediaAcessoES
            Me.AnoLectivo = AnoLectivo
            Me.DataCarta = DataCarta
            Me.TermoFolha = TermoFolha
            Me.TermoLivro = TermoLivro
            Me.Disciplinas = Disciplinas
            Me.MCD_DecLei139 = MCD_DecLei139
            Me.Media_DecLei139 = Media_DecLei139
            Me.MediaAcessoES_DecLei139 = MediaAcessoES_DecLei139
        End Sub

    End Class
End Namespace
