' Defines the permission flags for a student's external access and a derived record that attaches
' the student's identity to them. PermissoesAcessoExternoDoAluno gets all its values through
' constructors. The parameterless and the permissions-based constructors both chain into the
' thirteen-argument one, which fills the identity and base permission fields. Only the
' permissions-based constructor then copies the two billing flags. MatriculaTurmaCursoEE is a
' plain property bag for rows that pair an enrolment with a guardian.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Utilizadores
Imports TalroZo.GLOBAL_

Partial Public Class UtilzadoresService

    Partial Public Class AcessoExternoAluno

        Partial Public Class PermissoesAcessoExterno

            ''' <summary>
            ''' These flags default to False, so an instance grants no access until a constructor or
            ''' caller sets them.
            ''' </summary>
            Public Property PodeAcederApp As Boolean
            Public Property PodeAcederFacturacaoConsulta As Boolean
            Public Property PodeAcederFacturacaoApp As Boolean

        End Class

    End Class

    Public Class PermissoesAcessoExternoDoAluno : Inherits AcessoExternoAluno.PermissoesAcessoExterno

        Public Property NumeroProcesso As Integer
        Public Property NIF As Integer
        Public Property OutroDocIdent As String
        Public Property E_Aluno As Boolean
        Public Property E_EE As Boolean
        Public Property NomeAluno As String
        Public Property NomeTurmaExtenso As String
        Public Sub New()
            ' Chains with zero, empty strings and False, so a default record has no identity, no
            ' student or guardian role and no access.
            Me.New(0, "", "", 0, "", 0, 0, 0, False, False, False, False, "")
        End Sub

        Public Sub New(NumeroProcesso As Integer, NomeAluno As String, NomeTurmaExtenso As String, NIF As Integer, Permissoes As AcessoExternoAluno.PermissoesAcessoExterno, E_Aluno As Boolean, E_EE As Boolean, OutroDocIdent As String)

            ' Permissoes must not be Nothing, because its members are read in this chained call
            ' before any other step.
            Me.New(NumeroProcesso,
                   NomeAluno,
                   NomeTurmaExtenso,
                   NIF,
                   Permissoes.EMail,
                   Permissoes.FK_Utilizador,
                   Permissoes.FK_Ligacao,
                   Permissoes.FK_Parentesco,
                   Permissoes.PodeAcederConsulta,
                   Permissoes.PodeAcederApp,
                   E_Aluno,
                   E_EE,
                   OutroDocIdent)

            ' The chained constructor has no billing parameters, so these two flags are copied
            ' afterwards. Without these lines both would stay False.
            MyClass.PodeAcederFacturacaoConsulta = Permissoes.PodeAcederFacturacaoConsulta
            MyClass.PodeAcederFacturacaoApp = Permissoes.PodeAcederFacturacaoApp

        End Sub

        ''' <summary>
        ''' This overload does not set PodeAcederFacturacaoConsulta or PodeAcederFacturacaoApp, so
        ''' callers that use it directly get False for both.
        ''' </summary>
        Public Sub New(NumeroProcesso As Integer, NomeAluno As String, NomeTurmaExtenso As String, NIF As Integer, EMail As String, FK_Utilizador As Integer, FK_Ligacao As Integer, FK_Parentesco As Integer,
                       PodeAcederConsulta As Boolean, PodeAcederApp As Boolean, E_Aluno As Boolean, E_EE As Boolean, OutroDocIdent As String)

            MyClass.NumeroProcesso = NumeroProcesso
            MyClass.NomeAluno = NomeAluno
            MyClass.NomeTurmaExtenso = NomeTurmaExtenso
            MyClass.NIF = NIF
            MyClass.OutroDocIdent = OutroDocIdent
            MyClass.EMail = EMail
            MyClass.FK_Utilizador = FK_Utilizador
            MyClass.FK_Ligacao = FK_Ligacao
            MyClass.FK_Parentesco = FK_Parentesco
            MyClass.PodeAcederConsulta = PodeAcederConsulta
            MyClass.PodeAcederApp = PodeAcederApp
            MyClass.E_Aluno = E_Aluno
            MyClass.E_EE = E_EE

        End Sub

    End Class

    ''' <summary>
    ''' Friend, as UtilService.DaListaAlunosMatriculadosECurso returns it. Pairs one enrolment with the guardian's contact and tax
    ''' details.
    ''' </summary>
    Friend Class MatriculaTurmaCursoEE

        Public Property FK_Matricula As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Curso As Integer
        Public Property FK_Ano As Integer
        Public Property FK_Turma As Integer
        Public Property NomeTurmaExtenso As String
        Public Property FK_Escola As Integer
        Public Property DataMatricula As Date

        ''' <summary>
        ''' The fields from here down describe the guardian linked to the enrolment above, not the
        ''' student.
        ''' </summary>
        Public Property FK_EncarregadoEducacao As Integer
        Public Property EmailEE As String
        Public Property EmailInstEE As String
        Public Property NIFEE As Integer
        Public Property OutroDocIdentEE As String
        Public Property ParentescoMisiEE As Integer

        Public Property Modalidade As ModalidadeDeEnsino

    End Class


End Class
