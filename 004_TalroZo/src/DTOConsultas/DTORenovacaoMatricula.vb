' Holds the data of one renewal record as a plain carrier with no logic or validation of its own.
' All its properties are public and settable, and the single constructor fills them from its
' arguments. Obs, FK_Matricula, AnoLectivo, AnoTurma and DataAlteracao live in members inherited
' from AbstractRenovacao rather than declared here. Because the only constructor takes arguments,
' the class gets no implicit parameterless constructor, so building an instance means passing all
' forty-one values in the signature's order.
Imports TalroZo.Consulta

Namespace DTOConsultas

    Public Class DTORenovacaoMatricula
        Inherits AbstractRenovacao

        Public Property PK_Renovacao As Integer
        Public Property Transita As Boolean
        Public Property FK_EncarregadoEducacao As Integer
        Public Property TipoEE As Integer
        Public Property NomeEE As String
        Public Property Morada As String
        Public Property IDCodigoPostal As Integer
        Public Property Telefone As String
        Public Property Telemovel As String
        Public Property IdTipoDoc As Integer         ' Alterado para Integer em vez de nvarchar(10)
        Public Property NumDoc As String        ' nvarchar(50)
        Public Property DataNascimento As DateTime     ' datetime
        Public Property Sexo As String        ' nvarchar(10)
        ''' <summary>
        ''' EMR holds an EMRStatus value while EMRDesc holds separate text. The constructor stores
        ''' each as given, so nothing here keeps the two consistent.
        ''' </summary>
        Public Property EMR As EMRStatus              ' tinyint
        Public Property EMRDesc As String
        Public Property LEI As Integer
        Public Property LEII As Integer
        Public Property IDAreaCurricular As Integer
        Public Property AreaCurricular As String
        Public Property MudarEscola As Boolean
        Public Property MudarEscola1 As String
        Public Property MudarEscola2 As String
        Public Property MudarEscola3 As String
        Public Property MudarEscola4 As String
        Public Property MudarEscola5 As String
        Public Property DataCriacao As DateTime
        Public Property IDOfertaComplementar As Integer
        Public Property TemIrmaosNaEscola As Boolean
        Public Property EscolaIrmao As String
        Public Property NomeIrmao As String
        Public Property AnoEscolaridadeIrmao As String
        Public Property IdadeIrmao As String
        Public Property MudarEscola_Moral As Boolean
        Public Property MudarEscola_MoralNome As String
        Public Property MudarEscola_LEI As Integer
        Public Property MudarEscola_LEII As Integer
        'Numero s removel por documentos duplicados
        Public Property NumeroDeSerie As Integer

        ''' <summary>
        ''' The parameter order differs from the property declarations. DataAlteracao sits between
        ''' DataCriacao and idofertacomplementar, mudarEscola5 follows idofertacomplementar instead
        ''' of MudarEscola4, and obs comes last, so positional callers must follow this list.
        ''' NumeroDeSerie is not a parameter and stays 0 unless it is set after construction.
        ''' </summary>
        Sub New(PK_Renovacao As Integer, FK_Matricula As Integer, AnoLectivo As Integer,
                AnoTurma As Integer, Transita As Boolean, FK_EncarregadoEducacao As Integer,
                TipoEE As Integer, NomeEE As String, Morada As String, IDCodigoPostal As Integer,
                Telefone As String, Telemovel As String, IdTipoDoc As Integer,
                NumDoc As String, DataNascimento As DateTime, Sexo As String,
                EMR As EMRStatus, EMRDesc As String, LEI As Integer, LEII As Integer,
                IDAreaCurricular As Integer, AreaCurricular As String, MudarEscola As Boolean,
                MudarEscola1 As String, MudarEscola2 As String, MudarEscola3 As String,
                MudarEscola4 As String, DataCriacao As DateTime, DataAlteracao As DateTime,
                idofertacomplementar As Integer, mudarEscola5 As String, temIrmaosNaEscola As Boolean,
                escolaIrmao As String, nomeIrmao As String, anoEscolaridadeIrmao As String,
                idadeIrmao As String, mudarEscola_Moral As Boolean, mudarEscola_MoralNome As String,
                mudarEscola_LEI As Integer, mudarEscola_LEII As Integer, obs As String)
            ' Obs, FK_Matricula, AnoLectivo, AnoTurma and DataAlteracao are not declared in this
            ' class, so these assignments write members inherited from AbstractRenovacao.
            Me.Obs = obs
            Me.FK_Matricula = FK_Matricula
            Me.PK_Renovacao = PK_Renovacao
            Me.AnoLectivo = AnoLectivo
            Me.AnoTurma = AnoTurma
            Me.Transita = Transita
            Me.FK_EncarregadoEducacao = FK_EncarregadoEducacao
            Me.TipoEE = TipoEE
            Me.NomeEE = NomeEE
            Me.Morada = Morada
            Me.IDCodigoPostal = IDCodigoPostal
            Me.Telefone = Telefone
            Me.Telemovel = Telemovel
            Me.EMR = EMR
            Me.EMRDesc = EMRDesc
            Me.LEI = LEI
            Me.LEII = LEII
            Me.IDAreaCurricular = IDAreaCurricular
            Me.AreaCurricular = AreaCurricular
            Me.MudarEscola = MudarEscola
            Me.MudarEscola1 = MudarEscola1
            Me.MudarEscola2 = MudarEscola2
            Me.MudarEscola3 = MudarEscola3
            Me.MudarEscola4 = MudarEscola4
            ' Visual Basic names are case-insensitive, so inside the constructor the parameter
            ' mudarEscola5 hides the property MudarEscola5. The Me. prefix is what makes the left
            ' side the property. Without it the parameter would be assigned to itself and the
            ' property would keep its default.
            Me.MudarEscola5 = mudarEscola5
            Me.DataCriacao = DataCriacao
            Me.DataAlteracao = DataAlteracao
            Me.IDOfertaComplementar = idofertacomplementar
            Me.TemIrmaosNaEscola = temIrmaosNaEscola
            Me.EscolaIrmao = escolaIrmao
            Me.NomeIrmao = nomeIrmao
            Me.AnoEscolaridadeIrmao = anoEscolaridadeIrmao
            Me.IdadeIrmao = idadeIrmao
            Me.MudarEscola_Moral = mudarEscola_Moral
            Me.MudarEscola_MoralNome = mudarEscola_MoralNome
            Me.MudarEscola_LEI = mudarEscola_LEI
            Me.MudarEscola_LEII = mudarEscola_LEII
            ' The document, birth date and sex values are assigned last, but the order of these
            ' assignments has no effect, since none of them reads another property.
            Me.IdTipoDoc = IdTipoDoc
            Me.NumDoc = NumDoc
            Me.DataNascimento = DataNascimento
            Me.Sexo = Sexo
        End Sub


    End Class

End Namespace
