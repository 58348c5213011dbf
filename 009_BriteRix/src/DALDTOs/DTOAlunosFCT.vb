Namespace DALDTOs
    ''' <summary>
    ''' A student of a class with his FCT placement: company, its monitor and the supervising teacher.
    ''' </summary>
    Partial Public Class DTOAlunosFCT

        ''' <summary>
        ''' The MatriculaAlunoFCT row behind this placement.
        ''' </summary>
        Public Property PK_MatriculaAlunoFCT As Integer
        Public Property Processo As Integer
        Public Property NumOrdem As Integer
        Public Property FK_Aluno As Integer
        Public Property Nome As String
        Public Property FK_Empresa As Integer
        Public Property Empresa As String
        Public Property FK_Monitor As Integer
        Public Property Monitor As String
        ''' <summary>
        ''' Each person is carried with both a full name and a short name, so lists can show either
        ''' one.
        ''' </summary>
        Public Property MonitorNomeReduzido As String
        Public Property FK_Orientador As Integer
        Public Property Orientador As String
        Public Property OrientadorNomeReduzido As String

        ''' <summary>
        ''' Copies each argument into the property of the same name. There is no parameterless
        ''' constructor here. Other files of this partial class add _Estagio and NumOrdemTurma,
        ''' which this constructor does not set, so _Estagio stays Nothing until a caller assigns
        ''' it.
        ''' </summary>
        Public Sub New(ByVal PK_MatriculaAlunoFCT As Integer, ByVal Processo As Integer, ByVal NumOrdem As Integer, ByVal FK_Aluno As Integer, ByVal Nome As String, ByVal FK_Empresa As Integer, ByVal Empresa As String, ByVal FK_Monitor As Integer, ByVal Monitor As String, ByVal MonitorNomeReduzido As String, ByVal FK_Orientador As Integer, ByVal Orientador As String, ByVal OrientadorNomeReduzido As String)
            Me.PK_MatriculaAlunoFCT = PK_MatriculaAlunoFCT
            Me.Processo = Processo
            Me.NumOrdem = NumOrdem
            Me.FK_Aluno = FK_Aluno
            Me.Nome = Nome
            Me.FK_Empresa = FK_Empresa
            Me.Empresa = Empresa
            Me.FK_Monitor = FK_Monitor
            Me.Monitor = Monitor
            Me.MonitorNomeReduzido = MonitorNomeReduzido
            Me.FK_Orientador = FK_Orientador
            Me.Orientador = Orientador
            Me.OrientadorNomeReduzido = OrientadorNomeReduzido
        End Sub

    End Class
End Namespace
