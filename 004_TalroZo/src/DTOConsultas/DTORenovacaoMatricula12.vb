' Holds one enrolment renewal record as a data carrier derived from AbstractRenovacao, with
' guardian details, identity document, course and subject choices, school-change wishes and
' sibling information. Its only constructor copies every argument straight into a property without
' validation. Because an explicit constructor is declared, Visual Basic supplies no parameterless
' one, so callers must pass every value positionally.
Imports TalroZo.Consulta

Namespace DTOConsultas
Public Class DTORenovacaoMatricula12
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

    Public Property IdTipoDoc As Integer
    Public Property NumDoc As String
    Public Property DataNascimento As Date
    Public Property Sexo As String

    ''' <summary>
    ''' EMR and EMRDesc are filled independently by the constructor, so nothing here keeps the
    ''' description consistent with the status.
    ''' </summary>
    Public Property EMR As EMRStatus

    Public Property EMRDesc As String
    Public Property MudarCurso As Boolean

    Public Property FK_Curso As Integer
    Public Property LE As String
    Public Property Disc1 As String
    Public Property Disc2 As String
    Public Property Disc3 As String

    ''' <summary>
    ''' The flag and the five choice strings are stored as given, so choices may be present even
    ''' when MudarEscola is False. MudarCurso and FK_Curso behave the same way.
    ''' </summary>
    Public Property MudarEscola As Boolean
    Public Property MudarEscola1 As String
    Public Property MudarEscola2 As String
    Public Property MudarEscola3 As String
    Public Property MudarEscola4 As String
    Public Property MudarEscola5 As String

    Public Property TemIrmaosNaEscola As Boolean
    Public Property EscolaIrmao As String
    Public Property NomeIrmao As String
    Public Property AnoEscolaridadeIrmao As String
    Public Property IdadeIrmao As String
    Public Property MudarEscola_Moral As Boolean
    Public Property MudarEscola_MoralNome As String
    Public Property MudarEscola_CursoPretendido As String

    Public Property DataCriacao As Date
    ''' <summary>
    ''' The constructor does not take NumeroDeSerie, so it stays 0 until a caller sets it after
    ''' construction.
    ''' </summary>
    Public Property NumeroDeSerie As Integer
    ''' <summary>
    ''' DataCriacao and DataAlteracao sit between MudarEscola4 and mudarEscola5, and obs comes last.
    ''' A positional caller that assumes grouped dates would silently shift values into the wrong
    ''' string and date slots.
    ''' </summary>
    Public Sub New(PK_Renovacao As Integer, FK_Matricula As Integer, AnoLectivo As Integer, AnoTurma As Integer, Transita As Boolean, FK_EncarregadoEducacao As Integer, TipoEE As Integer,
                       NomeEE As String, Morada As String, IDCodigoPostal As Integer, Telefone As String, Telemovel As String, IdTipoDoc As Integer, NumDoc As String, DataNascimento As Date, Sexo As String, EMR As EMRStatus, EMRDesc As String,
                       MudarCurso As Boolean, FK_Curso As Integer, LE As String, Disc1 As String, Disc2 As String, Disc3 As String, MudarEscola As Boolean, MudarEscola1 As String, MudarEscola2 As String, MudarEscola3 As String,
                       MudarEscola4 As String, DataCriacao As Date, DataAlteracao As Date, mudarEscola5 As String, temIrmaosNaEscola As Boolean, escolaIrmao As String, nomeIrmao As String, anoEscolaridadeIrmao As String,
                       idadeIrmao As String, mudarEscola_Moral As Boolean, mudarEscola_MoralNome As String, mudarEscola_CursoPretendido As String, obs As String)

        ' Me. is required because Visual Basic names are case-insensitive, so each parameter hides
        ' the same-named property and a bare assignment would set the parameter. Obs,
        ' FK_Matricula, AnoLectivo, AnoTurma and DataAlteracao are not declared in this class
        ' body.
        Me.Obs = obs
        Me.PK_Renovacao = PK_Renovacao
        Me.FK_Matricula = FK_Matricula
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
        Me.MudarCurso = MudarCurso
        Me.FK_Curso = FK_Curso
        Me.LE = LE
        Me.Disc1 = Disc1
        Me.Disc2 = Disc2
        Me.Disc3 = Disc3
        Me.MudarEscola = MudarEscola
        Me.MudarEscola1 = MudarEscola1
        Me.MudarEscola2 = MudarEscola2
        Me.MudarEscola3 = MudarEscola3
        Me.MudarEscola4 = MudarEscola4
        Me.MudarEscola5 = mudarEscola5
        Me.DataCriacao = DataCriacao
        Me.DataAlteracao = DataAlteracao
        Me.TemIrmaosNaEscola = temIrmaosNaEscola
        Me.EscolaIrmao = escolaIrmao
        Me.NomeIrmao = nomeIrmao
        Me.AnoEscolaridadeIrmao = anoEscolaridadeIrmao
        Me.IdadeIrmao = idadeIrmao
        Me.MudarEscola_Moral = mudarEscola_Moral
        Me.MudarEscola_MoralNome = mudarEscola_MoralNome
        Me.MudarEscola_CursoPretendido = mudarEscola_CursoPretendido

        ' The document and birth fields are assigned last, but these are independent assignments,
        ' so the order has no effect.
        Me.IdTipoDoc = IdTipoDoc
        Me.NumDoc = NumDoc
        Me.DataNascimento = DataNascimento
        Me.Sexo = Sexo

    End Sub
End Class
End Namespace
