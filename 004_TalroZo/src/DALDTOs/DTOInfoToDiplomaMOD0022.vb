' Holds the personal, school and registry data for one diploma, with the conclusion and
' certificate dates kept as day, month and year strings in the nested DataCertificado type. Three
' constructors fill different subsets: an empty one for setting properties one by one, a shorter
' one without the administrative, locality and certificate-date fields, and a full one that takes
' those too. The only computed output is GetDataNascimentoEmString, which formats the birth date
' as text.
Namespace DALDTOs
Public Class DTOInfoToDiplomaMOD0022

    ''' <summary>
    ''' Keeps the date parts as strings, so no calendar validation happens and whatever text the
    ''' caller passes is kept as given.
    ''' </summary>
    Public Class DataCertificado
        Public Property Dia As String
        Public Property Mes As String
        Public Property Ano As String

        Public Sub New(dia As String, mes As String, ano As String)
            Me.Dia = dia
            Me.Mes = mes
            Me.Ano = ano
        End Sub
    End Class

    ''' <summary>
    ''' Filled only by the full constructor. The public CargoCertificado property is a separate
    ''' auto-property that no constructor sets.
    ''' </summary>
    Private _CargoCertificadorDiploma As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Leaves NomeAdministrativo, CargoAdministrativo, LocalidadeDiploma, DataDoCertificado and
    ''' CargoCertificado at Nothing. Callers that need them must set those properties afterwards.
    ''' </summary>
    Public Sub New(nomeEscola As String, nomeDiplomado As String, naturalidadeFeguesiaDiplomado As String, naturalidadeConcelhoDiplomadoParte1 As String,
                   naturalidadeConcelhoDiplomadoParte2 As String, dataNascimentoDiplomado As Date, filiacao1DiplomadoParte1 As String,
                   filiacao1DiplomadoParte2 As String, filiacao2Diplomado As String, dataDeConclusao As DataCertificado, livro As String, folha As String)
        Me.NomeEscola = nomeEscola
        Me.NomeDiplomado = nomeDiplomado
        Me.NaturalidadeFeguesiaDiplomado = naturalidadeFeguesiaDiplomado
        Me.NaturalidadeConcelhoDiplomadoParte1 = naturalidadeConcelhoDiplomadoParte1
        Me.NaturalidadeConcelhoDiplomadoParte2 = naturalidadeConcelhoDiplomadoParte2
        Me.DataNascimentoDiplomado = dataNascimentoDiplomado
        Me.Filiacao1DiplomadoParte1 = filiacao1DiplomadoParte1
        Me.Filiacao1DiplomadoParte2 = filiacao1DiplomadoParte2
        Me.Filiacao2Diplomado = filiacao2Diplomado
        Me.DataDeConclusao = dataDeConclusao
        Me.Livro = livro
        Me.Folha = folha
    End Sub


    Public Sub New(nomeEscola As String, nomeAdministrativo As String, cargoAdministrativo As String, nomeDiplomado As String, naturalidadeFeguesiaDiplomado As String,
                   naturalidadeConcelhoDiplomadoParte1 As String, naturalidadeConcelhoDiplomadoParte2 As String, dataNascimentoDiplomado As Date,
                   filiacao1DiplomadoParte1 As String, filiacao1DiplomadoParte2 As String, filiacao2Diplomado As String, dataDeConclusao As DataCertificado,
                   livro As String, folha As String, localidadeDiploma As String, dataDoCertificado As DataCertificado, cargoCertificadorDiploma As String)
        Me.NomeEscola = nomeEscola
        Me.NomeAdministrativo = nomeAdministrativo
        Me.CargoAdministrativo = cargoAdministrativo
        Me.NomeDiplomado = nomeDiplomado
        Me.NaturalidadeFeguesiaDiplomado = naturalidadeFeguesiaDiplomado
        Me.NaturalidadeConcelhoDiplomadoParte1 = naturalidadeConcelhoDiplomadoParte1
        Me.NaturalidadeConcelhoDiplomadoParte2 = naturalidadeConcelhoDiplomadoParte2
        Me.DataNascimentoDiplomado = dataNascimentoDiplomado
        Me.Filiacao1DiplomadoParte1 = filiacao1DiplomadoParte1
        Me.Filiacao1DiplomadoParte2 = filiacao1DiplomadoParte2
        Me.Filiacao2Diplomado = filiacao2Diplomado
        Me.DataDeConclusao = dataDeConclusao
        Me.Livro = livro
        Me.Folha = folha
        Me.LocalidadeDiploma = localidadeDiploma
        Me.DataDoCertificado = dataDoCertificado
        _CargoCertificadorDiploma = cargoCertificadorDiploma
    End Sub


    Public Property NomeEscola As String
    Public Property NomeAdministrativo As String
    Public Property CargoAdministrativo As String
    Public Property NomeDiplomado As String
    Public Property NaturalidadeFeguesiaDiplomado As String
    Public Property NaturalidadeConcelhoDiplomadoParte1 As String
    Public Property NaturalidadeConcelhoDiplomadoParte2 As String
    Public Property DataNascimentoDiplomado As Date

    Public Property Filiacao1DiplomadoParte1 As String
    Public Property Filiacao1DiplomadoParte2 As String
    Public Property Filiacao2Diplomado As String
    Public Property DataDeConclusao As DataCertificado
    Public Property Livro As String
    Public Property Folha As String
    Public Property LocalidadeDiploma As String
    Public Property DataDoCertificado As DataCertificado
    Public Property CargoCertificado As String

    ''' <summary>
    ''' Concatenates day, month and year as plain integers with five spaces between them and no zero
    ''' padding. For example, 5 March 2001 gives "5     3     2001". If the birth date was never
    ''' set, the Date default yields "1     1     1".
    ''' </summary>
    Public Function GetDataNascimentoEmString() As String
        Dim txtDataNascimento As String
        Dim espacos As String
        espacos = "     "
        txtDataNascimento = Me.DataNascimentoDiplomado.Day & espacos & Me.DataNascimentoDiplomado.Month & espacos & Me.DataNascimentoDiplomado.Year
        Return txtDataNascimento
    End Function
End Class
End Namespace
