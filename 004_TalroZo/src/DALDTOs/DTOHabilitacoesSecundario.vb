' Holds one student's secondary-school qualification record: keys, the 10th to 12th grade school
' years, promotion flags, four stored averages, diploma and certificate document data, and a list
' of grade rows. Values are stored exactly as given, and nothing here computes or checks them. Two
' public constructors fill the record, one taking DTOHabilitacoesSecundarioNotasComCores rows plus
' Variante and the other taking DTOHabilitacoesSecundarioNotasArt rows plus CodigoInternoCurso.
' Each constructor leaves the other one's list and extra field at their defaults. GetEmpty is the
' only way outside the class to get a blank instance.
Namespace DALDTOs
Public Class DTOHabilitacoesSecundario

    '[PATTec], [Livro], [Folha], [Projecto], [DataPAT]
    Property Projecto As String
    ''' <summary>
    ''' DateTime is a value type, so this is DateTime.MinValue rather than Nothing when no
    ''' constructor set it, for example after GetEmpty.
    ''' </summary>
    Property DataPAT As DateTime
    Property PAT As String
    Property Livro As String
    Property Folha As String
    Property TemEA As Boolean
    ''' <summary>
    ''' The four Double averages (with and without EF, access and plain) are stored as passed and
    ''' never recomputed here, so they are 0 on an empty instance.
    ''' </summary>
    Property NotaMediaAcessoComEF As Double
    Property Transita10Ano As Boolean
    Property Transita11Ano As Boolean
    Property Transita12Ano As Boolean
    Property PK_HabilitacaoSecundario As Integer
    Property FK_Aluno As Integer
    Property FK_Nivel As Integer
    Property FK_Curriculo As Integer
    Property Nome_Curriculo As String
    ''' <summary>
    ''' Each school year has a value field and a _Texto field, both plain strings with no parsing or
    ''' format check.
    ''' </summary>
    Property AnoLectivo10_Ano As String
    Property AnoLectivo10Ano_Texto As String
    Property AnoLectivo11_Ano As String
    Property AnoLectivo11Ano_Texto As String
    Property AnoLectivo12_Ano As String
    Property AnoLectivo12Ano_Texto As String
    Property Nota_MediaComEF As Double
    Property Data_Diploma As String
    ''' <summary>
    ''' Only the private constructor creates this list. The first public constructor assigns the
    ''' caller's list reference, so later changes on either side show in both. The second public
    ''' constructor never sets it, so it stays Nothing there.
    ''' </summary>
    Property Lista_Notas As List(Of DTOHabilitacoesSecundarioNotasComCores)
    Property NotaMediaAcessoSemEF As Double
    Property NotaMediaSemEF As Double
    Property CEI As Boolean
    Property PAFC As Boolean
    Property MediaBloqueada As Boolean

    ''' <summary>
    ''' This list is set only by the second public constructor. It is Nothing after GetEmpty or the
    ''' first constructor, so callers must test it before iterating.
    ''' </summary>
    Property Lista_NotasArt As List(Of DTOHabilitacoesSecundarioNotasArt)

    ''' <summary>
    ''' This is set only by the second constructor. It is 0 otherwise.
    ''' </summary>
    Property CodigoInternoCurso As Integer
    Property NumeroDocumentoDiploma As String
    Property CodigoDocumentoDiploma As String
    Property PasseJovemDiploma As String
    Property NumeroDocumentoCertificado As String
    Property CodigoDocumentoCertificado As String
    Property PasseJovemCertificado As String
    Property AreasExperienciasDesenvolvidasPIT As String

    Property LinkDiploma As String
    Property LinkCertificado As String
    Property CertificadoDiplomaDL54 As Boolean
    ''' <summary>
    ''' This is set only by the first constructor (from varianteMusica). It is 0 otherwise.
    ''' </summary>
    Property Variante As Integer
    ''' <summary>
    ''' No constructor sets these three foreign-equivalence fields. They start as False, False and 0
    ''' until a caller assigns them after construction.
    ''' </summary>
    Property EquivalenciaEstrangeira10Ano As Boolean
    Property EquivalenciaEstrangeira11Ano As Boolean
    Property NotaEquivalenciaEstrangeira As Double

    ''' <summary>
    ''' Returns an instance with Lista_Notas as an empty list and every other property at its type
    ''' default, including a Nothing Lista_NotasArt.
    ''' </summary>
    Public Shared Function GetEmpty() As DTOHabilitacoesSecundario
        Return New DTOHabilitacoesSecundario()

    End Function
    ''' <summary>
    ''' Because this constructor is private, New without arguments cannot be called outside the
    ''' class.
    ''' </summary>
    Private Sub New()
        Lista_Notas = New List(Of DTOHabilitacoesSecundarioNotasComCores)
    End Sub

    ''' <summary>
    ''' Every argument is positional, and many neighbours share a type, for example the six
    ''' school-year strings and the six document strings. Swapping two of them still compiles and
    ''' silently stores values in the wrong properties.
    ''' </summary>
    Public Sub New(
        ByVal PKHabilitacaoSecundario As Integer,
            ByVal FKAluno As Integer,
            ByVal FKNivel As Integer,
            ByVal FKCurriculo As Integer,
            ByVal NomeCurriculo As String,
            ByVal AnoLectivo10Ano As String,
            ByVal AnoLectivo10AnoTexto As String,
            ByVal AnoLectivo11Ano As String,
            ByVal AnoLectivo11AnoTexto As String,
            ByVal AnoLectivo12Ano As String,
            ByVal AnoLectivo12AnoTexto As String,
            ByVal NotaMediaComEF As Double,
            ByVal DataDiploma As String,
            ByVal ListaNotas As List(Of DTOHabilitacoesSecundarioNotasComCores),
            ByVal Transita10 As Boolean,
            ByVal Transita11 As Boolean,
            ByVal Transita12 As Boolean,
            ByVal NotaMediaDeAcessoEnsinoSuperiorComEF As Double,
            ByVal TemEnsinoArticulado As Boolean,
            ByVal PATTec As String,
            ByVal tLivro As String,
            ByVal tFolha As String,
            ByVal txtProjecto As String,
            ByVal dPAT As DateTime,
            ByVal mediaSemEF As Double,
            ByVal mediaAcessoSemEF As Double,
            ByVal CEI As Boolean,
            ByVal PAFC As Boolean,
            ByVal numeroDocumentoDiploma As String,
            ByVal codigoDocumentoDiploma As String,
            ByVal passeJovemDiploma As String,
            ByVal numeroDocumentoCertificado As String,
            ByVal codigoDocumentoCertificado As String,
            ByVal passeJovemCertificado As String,
            ByVal areasExperienciasDesenvolvidasPIT As String,
            ByVal linkDiploma As String,
            ByVal linkCertificado As String,
            ByVal certificadoDiplomaDL54 As Boolean,
            ByVal medBloqueada As Boolean,
            varianteMusica As Integer)
        ' Several parameter names differ from their targets: PATTec goes to PAT, dPAT to DataPAT,
        ' tLivro to Livro and TemEnsinoArticulado to TemEA.
        Variante = varianteMusica
        MediaBloqueada = medBloqueada
        Projecto = txtProjecto
        DataPAT = dPAT
        PAT = PATTec
        Livro = tLivro
        Folha = tFolha
        PK_HabilitacaoSecundario = PKHabilitacaoSecundario
        FK_Aluno = FKAluno
        FK_Nivel = FKNivel
        FK_Curriculo = FKCurriculo
        Nome_Curriculo = NomeCurriculo
        AnoLectivo10_Ano = AnoLectivo10Ano
        AnoLectivo10Ano_Texto = AnoLectivo10AnoTexto
        AnoLectivo11_Ano = AnoLectivo11Ano
        AnoLectivo11Ano_Texto = AnoLectivo11AnoTexto
        AnoLectivo12_Ano = AnoLectivo12Ano
        AnoLectivo12Ano_Texto = AnoLectivo12AnoTexto
        Nota_MediaComEF = NotaMediaComEF
        Data_Diploma = DataDiploma
        Lista_Notas = ListaNotas
        Transita10Ano = Transita10
        Transita11Ano = Transita11
        Transita12Ano = Transita12
        NotaMediaAcessoComEF = NotaMediaDeAcessoEnsinoSuperiorComEF
        TemEA = TemEnsinoArticulado
        NotaMediaSemEF = mediaSemEF
        NotaMediaAcessoSemEF = mediaAcessoSemEF
        ' Me. is required from here on because Visual Basic names are case-insensitive. A
        ' parameter such as numeroDocumentoDiploma hides the property NumeroDocumentoDiploma, and
        ' without Me the line would assign the parameter to itself, leaving the property unset.
        Me.CEI = CEI
        Me.PAFC = PAFC
        Me.NumeroDocumentoDiploma = numeroDocumentoDiploma
        Me.CodigoDocumentoDiploma = codigoDocumentoDiploma
        Me.PasseJovemDiploma = passeJovemDiploma
        Me.NumeroDocumentoCertificado = numeroDocumentoCertificado
        Me.CodigoDocumentoCertificado = codigoDocumentoCertificado
        Me.PasseJovemCertificado = passeJovemCertificado
        Me.AreasExperienciasDesenvolvidasPIT = areasExperienciasDesenvolvidasPIT
        Me.LinkDiploma = linkDiploma
        Me.LinkCertificado = linkCertificado
        Me.CertificadoDiplomaDL54 = certificadoDiplomaDL54
    End Sub

    ''' <summary>
    ''' Compared with the first constructor, this one takes the artistic grade list instead of
    ''' Lista_Notas. It takes codigoInterno between PAFC and the document fields, and it has no
    ''' Variante parameter.
    ''' </summary>
    Public Sub New(
        ByVal PKHabilitacaoSecundario As Integer,
        ByVal FKAluno As Integer,
        ByVal FKNivel As Integer,
        ByVal FKCurriculo As Integer,
        ByVal NomeCurriculo As String,
        ByVal AnoLectivo10Ano As String,
        ByVal AnoLectivo10AnoTexto As String,
        ByVal AnoLectivo11Ano As String,
        ByVal AnoLectivo11AnoTexto As String,
        ByVal AnoLectivo12Ano As String,
        ByVal AnoLectivo12AnoTexto As String,
        ByVal NotaMediaComEF As Double,
        ByVal DataDiploma As String,
        ByVal ListaNotasArtistico As List(Of DTOHabilitacoesSecundarioNotasArt),
        ByVal Transita10 As Boolean,
        ByVal Transita11 As Boolean,
        ByVal Transita12 As Boolean,
        ByVal NotaMediaDeAcessoEnsinoSuperiorComEF As Double,
        ByVal TemEnsinoArticulado As Boolean,
        ByVal PATTec As String,
        ByVal tLivro As String,
        ByVal tFolha As String,
        ByVal txtProjecto As String,
        ByVal dPAT As DateTime,
        ByVal mediaSemEF As Double,
        ByVal mediaAcessoSemEF As Double,
        ByVal CEI As Boolean,
        ByVal PAFC As Boolean,
        ByVal codigoInterno As Integer,
        ByVal numeroDocumentoDiploma As String,
        ByVal codigoDocumentoDiploma As String,
        ByVal passeJovemDiploma As String,
        ByVal numeroDocumentoCertificado As String,
        ByVal codigoDocumentoCertificado As String,
        ByVal passeJovemCertificado As String,
        ByVal areasExperienciasDesenvolvidasPIT As String,
        ByVal linkDiploma As String,
        ByVal linkCertificado As String,
        ByVal certificadoDiplomaDL54 As Boolean,
        ByVal medBloqueada As Boolean)
        ' MediaBloqueada is stored only. Nothing in this class reacts to it.
        MediaBloqueada = medBloqueada
        Projecto = txtProjecto
        DataPAT = dPAT
        PAT = PATTec
        Livro = tLivro
        Folha = tFolha
        PK_HabilitacaoSecundario = PKHabilitacaoSecundario
        FK_Aluno = FKAluno
        FK_Nivel = FKNivel
        FK_Curriculo = FKCurriculo
        Nome_Curriculo = NomeCurriculo
        AnoLectivo10_Ano = AnoLectivo10Ano
        AnoLectivo10Ano_Texto = AnoLectivo10AnoTexto
        AnoLectivo11_Ano = AnoLectivo11Ano
        AnoLectivo11Ano_Texto = AnoLectivo11AnoTexto
        AnoLectivo12_Ano = AnoLectivo12Ano
        AnoLectivo12Ano_Texto = AnoLectivo12AnoTexto
        Nota_MediaComEF = NotaMediaComEF
        Data_Diploma = DataDiploma
        Transita10Ano = Transita10
        Transita11Ano = Transita11
        Transita12Ano = Transita12
        NotaMediaAcessoComEF = NotaMediaDeAcessoEnsinoSuperiorComEF
        TemEA = TemEnsinoArticulado
        NotaMediaSemEF = mediaSemEF
        NotaMediaAcessoSemEF = mediaAcessoSemEF
        Me.CEI = CEI
        Me.PAFC = PAFC
        ' Only the artistic list is assigned here. Lista_Notas is never touched, so it stays
        ' Nothing on instances built this way.
        Lista_NotasArt = ListaNotasArtistico
        CodigoInternoCurso = codigoInterno
        Me.NumeroDocumentoDiploma = numeroDocumentoDiploma
        Me.CodigoDocumentoDiploma = codigoDocumentoDiploma
        Me.PasseJovemDiploma = passeJovemDiploma
        Me.NumeroDocumentoCertificado = numeroDocumentoCertificado
        Me.CodigoDocumentoCertificado = codigoDocumentoCertificado
        Me.PasseJovemCertificado = passeJovemCertificado
        Me.AreasExperienciasDesenvolvidasPIT = areasExperienciasDesenvolvidasPIT
        Me.LinkDiploma = linkDiploma
        Me.LinkCertificado = linkCertificado
        Me.CertificadoDiplomaDL54 = certificadoDiplomaDL54
    End Sub

End Class
End Namespace
