Imports InovarDal.DALIDENT

Partial Public Class UtilzadoresService

    ''' <summary>
    ''' One row of the list of external accesses (DaListaGestaoAcessosExterno): the student, the class and
    ''' course of the enrolment, and one external user's access to that student.
    ''' </summary>
    Partial Public Class AcessoExternoAluno

        Public Property PK_Pessoa As Integer
        Public Property GestorInvoicesUTg As Gestor_Invoices
        Public Property GestorInvoicesUPDPS As Gestor_Invoices
        Public Property GestorInvoicesUEX As Gestor_Invoices
        Public Property AnoEscolaridade As NomeAnoEscolar
        Public Property Fk_Aluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property Nome As String
        Public Property Apelido As String
        Public Property DataNascimento As Date
        Public Property NomeTurma As String
        Public Property Curso As Cursos.Curso
        Public Property Email As String
        ''' <summary>The kinship of the external user to the student (its description).</summary>
        Public Property Tipo As String
        Public Property PodeAcederConsulta As Boolean
        Public Property PodeAcederApp As Boolean
        Public Property PodeAcederFacturacaoConsulta As Boolean
        Public Property PodeAcederFacturacaoApp As Boolean

        ''' <summary>
        ''' An external user's access to a student, as the relation U_RelacaoUtilizadorExternoAluno holds it
        ''' (the query of DaListaGestaoAcessosExterno names its columns after these properties).
        ''' </summary>
        Partial Public Class PermissoesAcessoExterno

            Public Property EMail As String
            Public Property FK_Utilizador As Integer
            Public Property FK_Ligacao As Integer
            Public Property FK_Parentesco As Integer
            Public Property PodeAcederConsulta As Boolean

            ''' <summary>
            ''' The description of the kinship FK_Parentesco (the query reads only its key), from DaParentescos;
            ''' "" when it has none.
            ''' </summary>
            Public ReadOnly Property Parentesco As String
                Get
                    Dim descricao As String = Nothing
                    If DaParentescos().TryGetValue(FK_Parentesco, descricao) Then Return descricao
                    Return ""
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' A student whose records hold the e-mail searched (TryFindEmail): the process number, whether it
    ''' was found as the guardian's, the e-mail and the kinship to give the access.
    ''' </summary>
    Public Class DadosAcessoEncontrado
        Public Property Processo As Integer
        Public Property EE As Boolean
        Public Property Email As String
        Public Property Parentesco As Integer
    End Class

    ''' <summary>
    ''' The external user signed in and the students it may consult (BuildUserApp).
    ''' </summary>
    Public Class UserApp
        Public Property UserId As Integer
        Public Property UserLogin As String
        Public Property PermissoesAlunos As New List(Of UserData)
    End Class

    ''' <summary>
    ''' What an external user may do for one student (BuildUserApp, GetUserDataAluno).
    ''' </summary>
    Public Class UserData
        Public Property idAluno As Integer
        Public Property podeJustificarFaltas As Boolean
        Public Property podeReceberMensagens As Boolean
        Public Property temMesmaInfoEE As Boolean
        Public Property Parentesco As String
        Public Property temAcessoFaturacao As Boolean
        Public Property IsEE As Boolean
    End Class

    ''' <summary>
    ''' The outcome of ValidateUser: valid with the user's id, or not valid.
    ''' </summary>
    Private Class UserValidationResult

        Public ReadOnly Property IsValid As Boolean
        Public ReadOnly Property IdUser As Integer

        Private Sub New(isValid As Boolean, idUser As Integer)
            Me.IsValid = isValid
            Me.IdUser = idUser
        End Sub

        Public Shared ReadOnly Property NotValid As UserValidationResult
            Get
                Return New UserValidationResult(False, 0)
            End Get
        End Property

        Public Shared Function Valid(idUser As Integer) As UserValidationResult
            Return New UserValidationResult(True, idUser)
        End Function

    End Class

End Class
