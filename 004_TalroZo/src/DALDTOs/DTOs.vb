' Plain data holders for active staff, class representatives and SMTP mail settings. Only the
' staff record computes anything: NIF and EDocente are read-only views derived from CF and
' Docente.
Imports MilaLia.Core.Shared
Namespace DALDTOs

    Public Class DTOPessoalAtivoBrivoza

        Public Property PK_Pessoal As Integer

        Public Property Nome As String

        Public Property Email As String

        Public Property Telemovel As String

        Public Property Docente As String

        Public Property CF As Double

        Public ReadOnly Property NIF As String
            Get
                ' "F0" rounds to zero decimals with no group separators, so 123456789.0 gives
                ' "123456789" and 12.6 gives "13".
                Return Me.CF.ToString("F0")
            End Get
        End Property
        Public ReadOnly Property EDocente As Boolean
            Get
                ' Only an exact uppercase "S" gives True; "s", "N" or Nothing give False.
                Return Me.Docente = "S"
            End Get
        End Property
    End Class

    Public Class DTORepresentanteTurma
        Public idAluno As Integer
        Public idEncarregadoEducacao As Integer
        ''' <summary>
        ''' The three role flags are independent, and nothing here stops more than one being True.
        ''' </summary>
        Public E_Delegado As Boolean
        Public E_SubDelegado As Boolean
        Public E_RepresentantePais As Boolean
        Public NomeAluno As String
        Public EMailAluno As String
        Public NomeEE As String
        Public EMailEE As String
    End Class

    Public Class EmailConfig
        Public Property EnableSSL As Boolean
        Public Property LoginSMTP As String
        Public Property PasswSMTP As String
        Public Property PortaSMTP As Integer
        Public Property SMTP As String

        ''' <summary>
        ''' Leaves every setting at its default (False, 0, Nothing), so callers set the properties
        ''' afterwards.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(enableSSL As Boolean, loginSMTP As String, pwSMTP As String, portaSMTP As Integer, smtp As String)
            Me.EnableSSL = enableSSL
            Me.LoginSMTP = loginSMTP
            Me.PasswSMTP = pwSMTP
            Me.PortaSMTP = portaSMTP
            Me.SMTP = smtp
        End Sub
    End Class
End Namespace
