' Holds one student's enrolment data for processing: the current year, class and subjects, the
' planned next-year placement, any school-change request, and submission details. Every property
' is filled in one pass by the single constructor. The `EMRStatus` and string fields are copied as
' given, with no checking.
Imports TalroZo.Consulta
Namespace DALDTOs
Public Class DTOMatriculaAProcessarSecundario
    Public Property PKAluno As Integer
    Public Property AnoActual As Integer
    Public Property TurmaActual As String
    Public Property NumeroProcesso As Integer
    Public Property DocumentoID As String
    Public Property NomeAluno As String
    Public Property Transita As Boolean
    Public Property LE As String
    Public Property Disc1 As String
    Public Property Disc2 As String
    Public Property Disc3 As String
    Public Property AnoFuturo As Integer
    ''' <summary>
    ''' This is an Integer, while `TurmaActual` is a String, so the current and future class values
    ''' can't be compared directly.
    ''' </summary>
    Public Property TurmaFutura As Integer
    Public Property MatElectronica As Boolean
    Public Property MudarEscola As Boolean
    Public Property PK_Curso As Integer

    Public Property Fk_MatriculaFutura As Integer
    ''' <summary>
    ''' The inline `New List` is always replaced by the constructor's argument. Passing `Nothing`
    ''' therefore leaves this property `Nothing`. The caller's list is stored by reference, so later
    ''' changes to it show up here.
    ''' </summary>
    Public Property EscolasPretendidasMudanca As New List(Of String)

    Public Property DataSubmissao As Date
    Public Property DataUltimaSubmissao As Date
    Public Property Observacoes As String
    Public Property Moral As EMRStatus
    Public Property Confisao As String

    Public Property temAlteracoes As Boolean

    ''' <summary>
    ''' The parameter order does not follow the property order. `TurmaFutura` comes before
    ''' `MatElectronica`, and `AnoFuturo` comes after `Pk_Curso`. `obs` precedes `moral`, `confisao`
    ''' and the two dates. Positional calls that swap two Integer arguments still compile and
    ''' silently store the wrong values.
    ''' </summary>
    Public Sub New(ByVal PKAluno As Integer, ByVal AnoActual As Integer, ByVal TurmaActual As String, ByVal NumeroProcesso As Integer, ByVal DocumentoID As String, ByVal NomeAluno As String, ByVal Transita As Boolean, ByVal LE As String, ByVal Disc1 As String, ByVal Disc2 As String, ByVal Disc3 As String, TurmaFutura As Integer, ByVal MatElectronica As Boolean, ByVal MudarEscola As Boolean, Pk_Curso As Integer, AnoFuturo As Integer, fkMatriculaFutura As Integer, ByVal escolasPretendidasMudanca As List(Of String), ByVal obs As String, ByVal moral As EMRStatus, ByVal confisao As String, ByVal dataSubmissao As Date, ByVal dataUltimaSubmissao As Date, temAlteracoes As Boolean)
        Me.DataSubmissao = dataSubmissao
        Me.DataUltimaSubmissao = dataUltimaSubmissao
        Me.Confisao = confisao
        Me.Observacoes = obs
        Me.PKAluno = PKAluno
        Me.AnoActual = AnoActual
        Me.TurmaActual = TurmaActual
        Me.NumeroProcesso = NumeroProcesso
        Me.DocumentoID = DocumentoID
        Me.NomeAluno = NomeAluno
        Me.Transita = Transita
        Me.LE = LE
        Me.Disc1 = Disc1
        Me.Disc2 = Disc2
        Me.Disc3 = Disc3
        Me.AnoFuturo = AnoFuturo
        Me.TurmaFutura = TurmaFutura
        Me.MatElectronica = MatElectronica
        Me.MudarEscola = MudarEscola
        Me.PK_Curso = Pk_Curso
        Me.Fk_MatriculaFutura = fkMatriculaFutura
        Me.EscolasPretendidasMudanca = escolasPretendidasMudanca
        Me.Moral = moral
        Me.temAlteracoes = temAlteracoes

    End Sub
End Class
End Namespace
