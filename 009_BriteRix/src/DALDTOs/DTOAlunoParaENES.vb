Namespace DALDTOs
    ''' <summary>
    ''' A student as the national exams (ENES) export lists him: document, name, process and class.
    ''' </summary>
    Public Class DTOAlunoParaENES

        ''' <summary>
        ''' Numeric id of the document type, kept alongside its text in TipoDocumento.
        ''' </summary>
        Public Property IDTipoDocumento As Integer
        Public Property TipoDocumento As String
        Public Property Documento As String
        Public Property Nome As String
        ''' <summary>
        ''' IDAluno is the student's key. NumeroProcesso is a separate number.
        ''' </summary>
        Public Property IDAluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property Turma As String
        Public Property IDTurma As Integer

        ''' <summary>
        ''' Arguments are copied in declaration order. There is no parameterless constructor, so
        ''' every instance is built fully populated.
        ''' </summary>
        Public Sub New(ByVal IDTipoDocumento As Integer, ByVal TipoDocumento As String, ByVal Documento As String, ByVal Nome As String, ByVal IDAluno As Integer, ByVal NumeroProcesso As Integer, ByVal Turma As String, ByVal IDTurma As Integer)
            Me.IDTipoDocumento = IDTipoDocumento
            Me.TipoDocumento = TipoDocumento
            Me.Documento = Documento
            Me.Nome = Nome
            Me.IDAluno = IDAluno
            Me.NumeroProcesso = NumeroProcesso
            Me.Turma = Turma
            Me.IDTurma = IDTurma
        End Sub

    End Class
End Namespace
