' Groups, in one object, the rows and totals that are read together for a biographic record map:
' per-record service rows, absence and leave entries with their legend, yearly absence, leave and
' service-time tables, references to other DTOs of the same namespace, seven integer totals and
' three strings. It does no computation, because each property only stores and returns its private
' field. Whatever fills the object decides its content, and whatever reads it gets those same
' references back. Nothing is created in the class, so every list and object member stays Nothing
' until assigned, and no order of assignment is required.
Imports TalroZo.DALDTOs

Namespace DALDTOs
Public Class DTOMapaRegistoBiografico
    ''' <summary>
    ''' Backing list for DadosReg. No constructor creates an empty list, so it is Nothing until a
    ''' caller assigns one, and readers must check for that before iterating.
    ''' </summary>
    Private _DadosReg As List(Of DadosRegisto)
    ''' <summary>
    ''' One row of record data. It has plain auto-properties with no constructor or validation, so
    ''' any field left unset keeps its type's default, and an unset number cannot be told apart from
    ''' a real zero.
    ''' </summary>
    Public Class DadosRegisto
        Public Property Ano As String
        Public Property Escola As String
        Public Property Forma As String
        Public Property DR As String
        Public Property TContas As String
        Public Property Sigla As String
        Public Property HorasSemanais As Integer
        ''' <summary>
        ''' Date properties left unset hold Date.MinValue (1 January of year 1), not Nothing, so a
        ''' missing start or end date shows up as that value rather than raising an error.
        ''' </summary>
        Public Property Inicio As Date
        Public Property Termo As Date
        Public Property FeriasConcedidas As Integer
        Public Property FeriasConcedidasTempo As Integer
        Public Property FeriasGozadas As Integer
        Public Property FeriasGozadasTempo As Integer
        Public Property AntigTotal As Integer
        Public Property AposentTotal As Integer
        Public Property DiutTotal As Integer
        Public Property FasesTotal As Integer
        Public Property ProgTotal As Integer
        Public Property ConcAntesProfTotal As Integer
        Public Property ConcDepoisProfTotal As Integer
        Public Property Alinea As String
        Public Property Observacoes1 As String
        Public Property Observacoes2 As String
        Public Property CodigoGrupo As String
        Public Property Nivel As String
        Public Property ValorVencimento As Double
        Public Property DataMudancaNivel As Date
    End Class
    ''' <summary>
    ''' The getter returns the stored list itself, not a copy. Items added or removed through it
    ''' change the list this object holds, and also any other holder of the same reference.
    ''' </summary>
    Public Property DadosReg As List(Of DadosRegisto)
        Get
            Return _DadosReg
        End Get
        Set(value As List(Of DadosRegisto))
            _DadosReg = value
        End Set
    End Property

    Private _FaltasLic As List(Of FaltasLicencas)
    ''' <summary>
    ''' One absence or leave entry, which can be filled field by field or in a single call to
    ''' SetValores.
    ''' </summary>
    Public Class FaltasLicencas
        Public Property Ano As String
        Public Property Inicio As Date
        Public Property Letra As String
        Public Property Total As Double
        Public Property TotalTempo As Double
        Public Property IDFalta As Integer
        Public Property Valor As Double
        Public Property Campo As String
        Public Property TipoFalta As String
        Public Property Ordem As Integer

        ''' <summary>
        ''' Overwrites all ten properties in one call, taking the arguments positionally in
        ''' declaration order. There is no partial update, and a string argument passed as Nothing
        ''' clears that field.
        ''' </summary>
        Public Sub SetValores(Ano As String, Inicio As Date, Letra As String, Total As Double, TotalTempo As Double, IDFalta As Integer, Valor As Double, Campo As String, TipoFalta As String, Ordem As Integer)
            ' Me. is required on each of these lines. The parameters share the property names and
            ' shadow them, so a bare Ano = Ano would assign the parameter to itself and leave the
            ' property unchanged.
            Me.Ano = Ano
            Me.Inicio = Inicio
            Me.Letra = Letra
            Me.Total = Total
            Me.TotalTempo = TotalTempo
            Me.IDFalta = IDFalta
            Me.Valor = Valor
            Me.Campo = Campo
            Me.TipoFalta = TipoFalta
            Me.Ordem = Ordem
        End Sub

    End Class
    Public Property FaltasLic As List(Of FaltasLicencas)
        Get
            Return _FaltasLic
        End Get
        Set(value As List(Of FaltasLicencas))
            _FaltasLic = value
        End Set
    End Property

    Private _FaltasLEg As List(Of FaltasLegenda)
    ''' <summary>
    ''' Legend entry holding the same Letra and IDFalta fields as FaltasLicencas, so a reader can
    ''' match absence entries to their description by either key.
    ''' </summary>
    Public Class FaltasLegenda
        Public Property Letra As String
        Public Property Descr As String
        Public Property IDFalta As Integer

    End Class
    Public Property FaltasLEg As List(Of FaltasLegenda)
        Get
            Return _FaltasLEg
        End Get
        Set(value As List(Of FaltasLegenda))
            _FaltasLEg = value
        End Set
    End Property

    ''' <summary>
    ''' A single DTODadosFichaBiografica object rather than a list, unlike the other Tab members.
    ''' </summary>
    Private _TabFichaBio As DTODadosFichaBiografica
    Public Property TabFichaBio As DTODadosFichaBiografica
        Get
            Return _TabFichaBio
        End Get
        Set(value As DTODadosFichaBiografica)
            _TabFichaBio = value
        End Set
    End Property

    Private _TabEscaloes As List(Of DTOEscaloesPessoal)
    Public Property TabEscaloes As List(Of DTOEscaloesPessoal)
        Get
            Return _TabEscaloes
        End Get
        Set(value As List(Of DTOEscaloesPessoal))
            _TabEscaloes = value
        End Set
    End Property

    Private _TabHabilit As List(Of DTOFichaBioHabilitacoes)
    Public Property TabHabilit As List(Of DTOFichaBioHabilitacoes)
        Get
            Return _TabHabilit
        End Get
        Set(value As List(Of DTOFichaBioHabilitacoes))
            _TabHabilit = value
        End Set
    End Property

    Private _TabEstagios As List(Of DTOEstagiosPessoal)
    Public Property TabEstagios As List(Of DTOEstagiosPessoal)
        Get
            Return _TabEstagios
        End Get
        Set(value As List(Of DTOEstagiosPessoal))
            _TabEstagios = value
        End Set
    End Property

    Private _TabFalt As List(Of TabFaltas)
    ''' <summary>
    ''' Yearly absence row keyed by Ano and Inicio, with eight columns Falt1 to Falt8 and eight
    ''' matching columns whose names end in F. All sixteen are strings, so any number kept here is
    ''' text and must be parsed by the reader.
    ''' </summary>
    Public Class TabFaltas
        Public Property Ano As String
        Public Property Inicio As Date
        Public Property Falt1 As String
        Public Property Falt2 As String
        Public Property Falt3 As String
        Public Property Falt4 As String
        Public Property Falt5 As String
        Public Property Falt6 As String
        Public Property Falt7 As String
        Public Property Falt8 As String
        Public Property Falt1F As String
        Public Property Falt2F As String
        Public Property Falt3F As String
        Public Property Falt4F As String
        Public Property Falt5F As String
        Public Property Falt6F As String
        Public Property Falt7F As String
        Public Property Falt8F As String

    End Class
    Public Property TabFalt As List(Of TabFaltas)
        Get
            Return _TabFalt
        End Get
        Set(value As List(Of TabFaltas))
            _TabFalt = value
        End Set
    End Property

    Private _TabLic As List(Of TabLicencas)
    ''' <summary>
    ''' Yearly leave row with seven Integer columns, Lic1 to Lic7, each 0 until set.
    ''' </summary>
    Public Class TabLicencas
        Public Property Ano As String
        Public Property Inicio As Date
        Public Property Lic1 As Integer
        Public Property Lic2 As Integer
        Public Property Lic3 As Integer
        Public Property Lic4 As Integer
        Public Property Lic5 As Integer
        Public Property Lic6 As Integer
        Public Property Lic7 As Integer

    End Class
    Public Property TabLic As List(Of TabLicencas)
        Get
            Return _TabLic
        End Get
        Set(value As List(Of TabLicencas))
            _TabLic = value
        End Set
    End Property

    Private _TabServico As List(Of TabTempoServ)
    ''' <summary>
    ''' Yearly service-time row whose Integer columns echo the DadosRegisto fields ending in Total
    ''' (Antig and AntigTotal, ConcAntes and ConcAntesProfTotal). Nothing in this class links or
    ''' sums them, so keeping them consistent is left to the code that fills both.
    ''' </summary>
    Public Class TabTempoServ
        Public Property Ano As String
        Public Property Inicio As Date
        Public Property Antig As Integer
        Public Property Aposent As Integer
        Public Property Diut As Integer
        Public Property Fases As Integer
        Public Property Prog As Integer
        Public Property ConcAntes As Integer
        Public Property ConcDepois As Integer

    End Class
    Public Property TabServico As List(Of TabTempoServ)
        Get
            Return _TabServico
        End Get
        Set(value As List(Of TabTempoServ))
            _TabServico = value
        End Set
    End Property

    ''' <summary>
    ''' Tot1 to Tot7 are independent integers that start at 0. The class never derives them from the
    ''' tables, so they hold only what a caller assigns.
    ''' </summary>
    Private _Tot1 As Integer
    Public Property Tot1 As Integer
        Get
            Return _Tot1
        End Get
        Set(value As Integer)
            _Tot1 = value
        End Set
    End Property

    Private _Tot2 As Integer
    Public Property Tot2 As Integer
        Get
            Return _Tot2
        End Get
        Set(value As Integer)
            _Tot2 = value
        End Set
    End Property

    Private _Tot3 As Integer
    Public Property Tot3 As Integer
        Get
            Return _Tot3
        End Get
        Set(value As Integer)
            _Tot3 = value
        End Set
    End Property


    Private _Tot4 As Integer
    Public Property Tot4 As Integer
        Get
            Return _Tot4
        End Get
        Set(value As Integer)
            _Tot4 = value
        End Set
    End Property

    Private _Tot5 As Integer
    Public Property Tot5 As Integer
        Get
            Return _Tot5
        End Get
        Set(value As Integer)
            _Tot5 = value
        End Set
    End Property

    Private _Tot6 As Integer
    Public Property Tot6 As Integer
        Get
            Return _Tot6
        End Get
        Set(value As Integer)
            _Tot6 = value
        End Set
    End Property

    Private _Tot7 As Integer
    Public Property Tot7 As Integer
        Get
            Return _Tot7
        End Get
        Set(value As Integer)
            _Tot7 = value
        End Set
    End Property

    ''' <summary>
    ''' Licencas, Licenca1 and Licenca2 are plain strings that start as Nothing, with no link in
    ''' this class to the leave tables.
    ''' </summary>
    Private _Licencas As String
    Public Property Licencas As String
        Get
            Return _Licencas
        End Get
        Set(value As String)
            _Licencas = value
        End Set
    End Property

    Private _Licenca1 As String
    Public Property Licenca1 As String
        Get
            Return _Licenca1
        End Get
        Set(value As String)
            _Licenca1 = value
        End Set
    End Property

    Private _Licenca2 As String
    Public Property Licenca2 As String
        Get
            Return _Licenca2
        End Get
        Set(value As String)
            _Licenca2 = value
        End Set
    End Property

End Class
End Namespace
