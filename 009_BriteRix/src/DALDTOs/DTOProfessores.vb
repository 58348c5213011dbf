' Holds a teacher's identity, contact details and school link. It has three constructors: an empty
' one, a full typed one, and a text-based one that converts its inputs and then calls the full
' one. NumeroIdentificacao and Professor_Externo are read-only aliases of NumID and
' Professor_ExternoEscola.
Namespace DALDTOs

    Public Class DTOProfessores
        Public Property Nome As String
        Public Property NomeReduzido As String
        Public Property NumeroContribuinte As String
        Public Property Email As String
        Public Property FK_Escola As Integer
        Public Property PK_Professor As Integer
        Public Property Telefone As String
        Public Property NumID As String
        Public Property Apagado As Boolean
        Public Property FK_Pessoal As Integer
        Public Property Professor_ExternoEscola As Boolean
        Public Property _NumeroProcesso As Integer
        Public Property GrupoDisciplinar As String

        ''' <summary>
        ''' Leaves strings as Nothing, integers as 0 and booleans as False, so callers must fill the
        ''' properties themselves.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' NIF goes to NumeroContribuinte and NumeroProcesso goes to _NumeroProcesso. Every other
        ''' argument maps to its like-named property.
        ''' </summary>
        Public Sub New(ByVal NomeProfessor As String, ByVal NomeReduzProfessor As String, ByVal NIF As String, ByVal EmailProfessor As String, ByVal FKEscola As Integer, ByVal PKProfessor As Integer, ByVal TelefoneProfessor As String,
                       ByVal NumeroID As String, ByVal Apagado As Boolean, ByVal FKPessoal As Integer, ByVal ProfessorExternoEscola As Boolean, ByVal NumeroProcesso As Integer, ByVal grupoDisciplinar As String)
            Me.Nome = NomeProfessor
            Me.NomeReduzido = NomeReduzProfessor
            Me.NumeroContribuinte = NIF
            Me.Email = EmailProfessor
            Me.FK_Escola = FKEscola
            Me.PK_Professor = PKProfessor
            Me.Telefone = TelefoneProfessor
            Me.NumID = NumeroID
            Me.Apagado = Apagado
            Me.FK_Pessoal = FKPessoal
            Me.Professor_ExternoEscola = ProfessorExternoEscola
            Me._NumeroProcesso = NumeroProcesso
            Me.GrupoDisciplinar = grupoDisciplinar
        End Sub


        ''' <summary>
        ''' The form the teacher lists of part 009 use: Apagado and FKPessoal as text ("" reads as
        ''' False and 0), no process number or subject group.
        ''' </summary>
        Public Sub New(ByVal NomeProfessor As String, ByVal NomeReduzProfessor As String, ByVal NIF As String, ByVal EmailProfessor As String, ByVal FKEscola As Integer, ByVal PKProfessor As Integer, ByVal TelefoneProfessor As String,
                       ByVal NumeroID As String, ByVal Apagado As String, ByVal FKPessoal As String, ByVal ProfessorExternoEscola As Boolean)
            ' Apagado is True for "True" in any letter case or for "1". Inputs such as "0", "yes"
            ' or Nothing give False. FKPessoal is read with Val, which reads the leading number:
            ' "42abc" gives 42 and "" gives 0. CInt then rounds to the nearest even integer, so
            ' "3.7" gives 4 and "2.5" gives 2. A value outside Integer range throws
            ' OverflowException.
            Me.New(NomeProfessor, NomeReduzProfessor, NIF, EmailProfessor, FKEscola, PKProfessor, TelefoneProfessor, NumeroID,
                   String.Equals(Apagado, "True", StringComparison.OrdinalIgnoreCase) OrElse Apagado = "1", CInt(Val(FKPessoal)), ProfessorExternoEscola, 0, "")
        End Sub

        ''' <summary>NumID (the identity document number) under the name part 009 uses.</summary>
        Public ReadOnly Property NumeroIdentificacao As String
            Get
                Return NumID
            End Get
        End Property

        ''' <summary>
        ''' Has no setter. To change the value, set Professor_ExternoEscola.
        ''' </summary>
        Public ReadOnly Property Professor_Externo As Boolean
            Get
                Return Professor_ExternoEscola
            End Get
        End Property

    End Class

End Namespace
