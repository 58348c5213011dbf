Namespace DALDTOs
    ''' <summary>
    ''' A student with his PAP (final project): title, supervisor, mark and dates.
    ''' </summary>
    Public Class DTOAlunosPAP

        ''' <summary>
        ''' Key of the student's PAP enrolment record.
        ''' </summary>
        Public Property PK_MatriculaAlunoPAP As Integer
        Public Property Processo As Integer
        Public Property NumOrdem As Integer
        Public Property FK_Aluno As Integer
        Public Property Nome As String
        Public Property Projecto As String
        Public Property FK_Orientador As Integer
        Public Property Orientador As String
        Public Property OrientadorNomeReduzido As String
        ''' <summary>
        ''' Double, so fractional marks are kept.
        ''' </summary>
        Public Property Nota As Double
        ''' <summary>
        ''' Held as text, not as Date, so the constructor passes the caller's formatting through
        ''' unchanged.
        ''' </summary>
        Public Property DataNota As String

        ''' <summary>
        ''' Arguments are copied in declaration order into the properties of the same name. There is
        ''' no parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal PK_MatriculaAlunoPAP As Integer, ByVal Processo As Integer, ByVal NumOrdem As Integer, ByVal FK_Aluno As Integer, ByVal Nome As String, ByVal Projecto As String, ByVal FK_Orientador As Integer, ByVal Orientador As String, ByVal OrientadorNomeReduzido As String, ByVal Nota As Double, ByVal DataNota As String)
            Me.PK_MatriculaAlunoPAP = PK_MatriculaAlunoPAP
            Me.Processo = Processo
            Me.NumOrdem = NumOrdem
            Me.FK_Aluno = FK_Aluno
            Me.Nome = Nome
            Me.Projecto = Projecto
            Me.FK_Orientador = FK_Orientador
            Me.Orientador = Orientador
            Me.OrientadorNomeReduzido = OrientadorNomeReduzido
            Me.Nota = Nota
            Me.DataNota = DataNota
        End Sub

    End Class
End Namespace
