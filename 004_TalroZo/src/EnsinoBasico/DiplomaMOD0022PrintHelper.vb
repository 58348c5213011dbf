' Holds the page coordinates where each field of a diploma is placed, for one configuration,
' teaching level and model. The full constructor takes every position explicitly. The short
' constructor chains to it with the shared default coordinates and a configuration id of 0.
' SetDefaultValues later puts every position back to those same defaults without touching the ids
' or the model, so a caller can reset a customised layout in place.
Namespace EnsinoBasico
Public Class DiplomaMOD0022PrintHelper
    ''' <summary>
    ''' Left at 0 by the short constructor, so only the full constructor can give it another value,
    ''' and SetDefaultValues does not reset it.
    ''' </summary>
    Public Property IDConfiguracao As Integer
    Public Property IDNivelDeEnsino As Integer
    Public Property Modelo As String

#Region "Posições genéricas"
    ''' <summary>
    ''' Each position is a settable Ponto2D, and fields printed on the same line share a Y value.
    ''' For example, the conclusion day, month and year all default to Y 391, with X values of 273,
    ''' 323 and 472.
    ''' </summary>
    Public Property PosicaoNomeAdministrativo As Ponto2D
    Public Property PosicaoCargoAdministrativo As Ponto2D
    Public Property PosicaoNomeDiplomado As Ponto2D
    Public Property PosicaoNaturalidadeFeguesiaDiplomado As Ponto2D
    Public Property PosicaoNaturalidadeConcelhoDiplomadoParte1 As Ponto2D
    Public Property PosicaoNaturalidadeConcelhoDiplomadoParte2 As Ponto2D
    Public Property PosicaoDataNascimentoDiplomado As Ponto2D
    Public Property PosicaoFiliacao1DiplomadoParte1 As Ponto2D
    Public Property PosicaoFiliacao1DiplomadoParte2 As Ponto2D
    Public Property PosicaoFiliacao2Diplomado As Ponto2D
    Public Property PosicaoDataDeConclusaoDia As Ponto2D
    Public Property PosicaoDataDeConclusaoMes As Ponto2D
    Public Property PosicaoDataDeConclusaoAno As Ponto2D
    Public Property PosicaoLivro As Ponto2D
    Public Property PosicaoFolha As Ponto2D
    Public Property PosicaoLocalidadeDiploma As Ponto2D
    Public Property PosicaoDiaDataDiploma As Ponto2D
    Public Property PosicaoMesDataDiploma As Ponto2D
    Public Property PosicaoAnoDataDiploma As Ponto2D
    Public Property PosicaoCargoCertificadorDiploma As Ponto2D
    Public Property PosicaoNomeEscola As Ponto2D

#End Region

    ''' <summary>
    ''' The Ponto2D parameters are positional and all of the same type, so swapping two of them in a
    ''' call compiles without error and only moves fields on the page. The school name comes first
    ''' here although it is stored last, and the short constructor relies on this exact order.
    ''' </summary>
    Public Sub New(posicaoNomeEscola As Ponto2D, posicaoNomeAdministrativo As Ponto2D, posicaoCargoAdministrativo As Ponto2D, posicaoNomeDiplomado As Ponto2D, posicaoNaturalidadeFeguesiaDiplomado As Ponto2D, posicaoNaturalidadeConcelhoDiplomadoParte1 As Ponto2D, posicaoNaturalidadeConcelhoDiplomadoParte2 As Ponto2D, posicaoDataNascimentoDiplomado As Ponto2D, posicaoFiliacao1DiplomadoParte1 As Ponto2D, posicaoFiliacao1DiplomadoParte2 As Ponto2D, posicaoFiliacao2Diplomado As Ponto2D, posicaoDataDeConclusaoDia As Ponto2D, posicaoDataDeConclusaoMes As Ponto2D, posicaoDataDeConclusaoAno As Ponto2D, posicaoLivro As Ponto2D, posicaoFolha As Ponto2D, posicaoLocalidadeDiploma As Ponto2D, posicaoDiaDataDiploma As Ponto2D, posicaoMesDataDiploma As Ponto2D, posicaoAnoDataDiploma As Ponto2D, posicaoCargoCertificadorDiploma As Ponto2D, idConfiguracao As Integer, idNivelDeEnsino As Integer, modelo As String)

        Me.IDConfiguracao = idConfiguracao
        Me.IDNivelDeEnsino = idNivelDeEnsino

        Me.PosicaoNomeAdministrativo = posicaoNomeAdministrativo
        Me.PosicaoCargoAdministrativo = posicaoCargoAdministrativo
        Me.PosicaoNomeDiplomado = posicaoNomeDiplomado
        Me.PosicaoNaturalidadeFeguesiaDiplomado = posicaoNaturalidadeFeguesiaDiplomado
        Me.PosicaoNaturalidadeConcelhoDiplomadoParte1 = posicaoNaturalidadeConcelhoDiplomadoParte1
        Me.PosicaoNaturalidadeConcelhoDiplomadoParte2 = posicaoNaturalidadeConcelhoDiplomadoParte2
        Me.PosicaoDataNascimentoDiplomado = posicaoDataNascimentoDiplomado
        Me.PosicaoFiliacao1DiplomadoParte1 = posicaoFiliacao1DiplomadoParte1
        Me.PosicaoFiliacao1DiplomadoParte2 = posicaoFiliacao1DiplomadoParte2
        Me.PosicaoFiliacao2Diplomado = posicaoFiliacao2Diplomado
        Me.PosicaoDataDeConclusaoDia = posicaoDataDeConclusaoDia
        Me.PosicaoDataDeConclusaoMes = posicaoDataDeConclusaoMes
        Me.PosicaoDataDeConclusaoAno = posicaoDataDeConclusaoAno
        Me.PosicaoLivro = posicaoLivro
        Me.PosicaoFolha = posicaoFolha
        Me.PosicaoLocalidadeDiploma = posicaoLocalidadeDiploma
        Me.PosicaoDiaDataDiploma = posicaoDiaDataDiploma
        Me.PosicaoMesDataDiploma = posicaoMesDataDiploma
        Me.PosicaoAnoDataDiploma = posicaoAnoDataDiploma
        Me.PosicaoCargoCertificadorDiploma = posicaoCargoCertificadorDiploma
        ' Modelo is stored exactly as given, and neither constructor checks it for Nothing or
        ' empty.
        Me.Modelo = modelo

        Me.PosicaoNomeEscola = posicaoNomeEscola
    End Sub

    ''' <summary>
    ''' Passes the defaults in the same order as the full constructor's parameter list, with 0 as
    ''' the configuration id. For instance, the school name lands at (188, 730) and the certifier's
    ''' role at (331, 130).
    ''' </summary>
    Public Sub New(idNivelDeEnsino As Integer, modelo As String)
        Me.New(_posicaoNomeEscolaDefault, _posicaoNomeAdministrativoDefault, _posicaoCargoAdministrativoDefault, _posicaoNomeDiplomadoDefault, _posicaoNaturalidadeFeguesiaDiplomadoDefault, _posicaoNaturalidadeConcelhoDiplomadoParte1Default, _posicaoNaturalidadeConcelhoDiplomadoParte2Default, _posicaoDataNascimentoDiplomadoDefault, _posicaoFiliacao1DiplomadoParte1Default, _posicaoFiliacao1DiplomadoParte2Default, _posicaoFiliacao2DiplomadoDefault, _posicaoDataDeConclusaoDiaDefault, _posicaoDataDeConclusaoMesDefault, _posicaoDataDeConclusaoAnoDefault, _posicaoLivroDefault, _posicaoFolhaDefault, _posicaoLocalidadeDiplomaDefault, _posicaoDiaDataDiplomaDefault, _posicaoMesDataDiplomaDefault, _posicaoAnoDataDiplomaDefault, _posicaoCargoCertificadorDiplomaDefault, 0, idNivelDeEnsino, modelo)

    End Sub

    ''' <summary>
    ''' Each default is a shared getter that builds a new Ponto2D on every call, so changing a
    ''' position on one instance cannot alter the defaults seen by later constructors or resets. The
    ''' Y values fall from 730 here to 130 for the certifier's role, in the order the fields are
    ''' declared.
    ''' </summary>
    Private Shared ReadOnly Property _posicaoNomeEscolaDefault As Ponto2D
        Get
            Return New Ponto2D(188, 730)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoNomeAdministrativoDefault As Ponto2D
        Get
            Return New Ponto2D(113, 601)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoCargoAdministrativoDefault As Ponto2D
        Get
            Return New Ponto2D(100, 569)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoNomeDiplomadoDefault As Ponto2D
        Get
            Return New Ponto2D(100, 541)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoNaturalidadeFeguesiaDiplomadoDefault As Ponto2D
        Get
            Return New Ponto2D(128, 510)
        End Get
    End Property

    ''' <summary>
    ''' Shares Y 510 with the freguesia at X 128, which puts both on one line, while part 2 moves to
    ''' X 100, Y 484.
    ''' </summary>
    Private Shared ReadOnly Property _posicaoNaturalidadeConcelhoDiplomadoParte1Default As Ponto2D
        Get
            Return New Ponto2D(363, 510)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoNaturalidadeConcelhoDiplomadoParte2Default As Ponto2D
        Get
            Return New Ponto2D(100, 484)
        End Get
    End Property

    ''' <summary>
    ''' Shares Y 482 with part 1 of the first filiação at X 413, and sits two units below part 2 of
    ''' the concelho at 484.
    ''' </summary>
    Private Shared ReadOnly Property _posicaoDataNascimentoDiplomadoDefault As Ponto2D
        Get
            Return New Ponto2D(282, 482)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoFiliacao1DiplomadoParte1Default As Ponto2D
        Get
            Return New Ponto2D(413, 482)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoFiliacao1DiplomadoParte2Default As Ponto2D
        Get
            Return New Ponto2D(100, 456)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoFiliacao2DiplomadoDefault As Ponto2D
        Get
            Return New Ponto2D(110, 422)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoDataDeConclusaoDiaDefault As Ponto2D
        Get
            Return New Ponto2D(273, 391)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoDataDeConclusaoMesDefault As Ponto2D
        Get
            Return New Ponto2D(323, 391)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoDataDeConclusaoAnoDefault As Ponto2D
        Get
            Return New Ponto2D(472, 391)
        End Get
    End Property

    ''' <summary>
    ''' Livro and folha share Y 301, at X 194 and 270.
    ''' </summary>
    Private Shared ReadOnly Property _posicaoLivroDefault As Ponto2D
        Get
            Return New Ponto2D(194, 301)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoFolhaDefault As Ponto2D
        Get
            Return New Ponto2D(270, 301)
        End Get
    End Property

    ''' <summary>
    ''' The locality and the issue date's day, month and year all share Y 182. The month's X of 331
    ''' is also the X used for the certifier's role at Y 130.
    ''' </summary>
    Private Shared ReadOnly Property _posicaoLocalidadeDiplomaDefault As Ponto2D
        Get
            Return New Ponto2D(110, 182)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoDiaDataDiplomaDefault As Ponto2D
        Get
            Return New Ponto2D(297, 182)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoMesDataDiplomaDefault As Ponto2D
        Get
            Return New Ponto2D(331, 182)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoAnoDataDiplomaDefault As Ponto2D
        Get
            Return New Ponto2D(473, 182)
        End Get
    End Property

    Private Shared ReadOnly Property _posicaoCargoCertificadorDiplomaDefault As Ponto2D
        Get
            Return New Ponto2D(331, 130)
        End Get
    End Property

    ''' <summary>
    ''' Writes the auto-property backing fields directly, which has the same effect as using the
    ''' setters because those carry no logic. The school name is set through its property instead.
    ''' IDConfiguracao, IDNivelDeEnsino and Modelo are left unchanged, so a reset keeps the instance
    ''' tied to its configuration and model.
    ''' </summary>
    Public Sub SetDefaultValues()
        Me._PosicaoNomeAdministrativo = _posicaoNomeAdministrativoDefault
        Me._PosicaoCargoAdministrativo = _posicaoCargoAdministrativoDefault
        Me._PosicaoNomeDiplomado = _posicaoNomeDiplomadoDefault
        Me._PosicaoNaturalidadeFeguesiaDiplomado = _posicaoNaturalidadeFeguesiaDiplomadoDefault
        Me._PosicaoNaturalidadeConcelhoDiplomadoParte1 = _posicaoNaturalidadeConcelhoDiplomadoParte1Default
        Me._PosicaoNaturalidadeConcelhoDiplomadoParte2 = _posicaoNaturalidadeConcelhoDiplomadoParte2Default
        Me._PosicaoDataNascimentoDiplomado = _posicaoDataNascimentoDiplomadoDefault
        Me._PosicaoFiliacao1DiplomadoParte1 = _posicaoFiliacao1DiplomadoParte1Default
        Me._PosicaoFiliacao1DiplomadoParte2 = _posicaoFiliacao1DiplomadoParte2Default
        Me._PosicaoFiliacao2Diplomado = _posicaoFiliacao2DiplomadoDefault
        Me._PosicaoDataDeConclusaoDia = _posicaoDataDeConclusaoDiaDefault
        Me._PosicaoDataDeConclusaoMes = _posicaoDataDeConclusaoMesDefault
        Me._PosicaoDataDeConclusaoAno = _posicaoDataDeConclusaoAnoDefault
        Me._PosicaoLivro = _posicaoLivroDefault
        Me._PosicaoFolha = _posicaoFolhaDefault
        Me._PosicaoLocalidadeDiploma = _posicaoLocalidadeDiplomaDefault
        Me._PosicaoDiaDataDiploma = _posicaoDiaDataDiplomaDefault
        Me._PosicaoMesDataDiploma = _posicaoMesDataDiplomaDefault
        Me._PosicaoAnoDataDiploma = _posicaoAnoDataDiplomaDefault
        Me._PosicaoCargoCertificadorDiploma = _posicaoCargoCertificadorDiplomaDefault
        Me.PosicaoNomeEscola = _posicaoNomeEscolaDefault
    End Sub
End Class
End Namespace
