''' <summary>
''' The origin of a ledger entry; NomeReduzido is the short code stored in the entry's CodigoTipoLancamento.
''' </summary>
Public NotInheritable Class OrigemLancamento

    ''' <summary>
    ''' Set only by the private constructor and never changed afterwards; as Equals is not
    ''' overridden, two origins compare by reference, which works because each code has exactly one
    ''' instance, while a code read back as text must be compared with this property.
    ''' </summary>
    Public ReadOnly Property NomeReduzido As String

    ''' <summary>
    ''' The private constructor and NotInheritable together mean no code outside the class can make
    ''' a new instance or subclass, so the shared fields below are the only origins outside code can
    ''' obtain.
    ''' </summary>
    Private Sub New(nomeReduzido As String)
        Me.NomeReduzido = nomeReduzido
    End Sub

    ''' <summary>
    ''' Returns the bare code, so concatenation or interpolation writes it directly; for example
    ''' $"{OrigemLancamento.REQMATE}" yields "REQMATE".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NomeReduzido
    End Function

    ''' <summary>
    ''' Each field is created once when the class is first initialized and holds a code equal to its
    ''' own name; the 60 fields are in alphabetical order of code, and a new origin needs only one
    ''' more line of this form.
    ''' </summary>
    Public Shared ReadOnly ANALIAMORT As New OrigemLancamento("ANALIAMORT")
    Public Shared ReadOnly ANALITICA As New OrigemLancamento("ANALITICA")
    Public Shared ReadOnly ANALITICAREG As New OrigemLancamento("ANALITICAREG")
    Public Shared ReadOnly ANALIVENC As New OrigemLancamento("ANALIVENC")
    Public Shared ReadOnly BALANCCMV As New OrigemLancamento("BALANCCMV")
    Public Shared ReadOnly BALANCREG As New OrigemLancamento("BALANCREG")
    Public Shared ReadOnly COMPROMENCERRAMENTO As New OrigemLancamento("COMPROMENCERRAMENTO")
    Public Shared ReadOnly COMPROMENCERRAMENTOREQ As New OrigemLancamento("COMPROMENCERRAMENTOREQ")
    Public Shared ReadOnly CONTCARTOES As New OrigemLancamento("CONTCARTOES")
    Public Shared ReadOnly DIVIDASTERC As New OrigemLancamento("DIVIDASTERC")
    ''' <summary>
    ''' The FC-prefixed codes are distinct strings from their unprefixed counterparts, such as
    ''' FCREQMATE and REQMATE, so an exact match on one never finds entries stored under the other.
    ''' </summary>
    Public Shared ReadOnly FCDEPB As New OrigemLancamento("FCDEPB")
    Public Shared ReadOnly FCDEPT As New OrigemLancamento("FCDEPT")
    Public Shared ReadOnly FCGUIASCOMPREC As New OrigemLancamento("FCGUIASCOMPREC")
    Public Shared ReadOnly FCGUIASPES As New OrigemLancamento("FCGUIASPES")
    Public Shared ReadOnly FCGUIASREPSALDO As New OrigemLancamento("FCGUIASREPSALDO")
    Public Shared ReadOnly FCLEVC As New OrigemLancamento("FCLEVC")
    Public Shared ReadOnly FCLEVT As New OrigemLancamento("FCLEVT")
    Public Shared ReadOnly FCPAGFOLHASV As New OrigemLancamento("FCPAGFOLHASV")
    Public Shared ReadOnly FCPRDF As New OrigemLancamento("FCPRDF")
    Public Shared ReadOnly FCPRDFSASE As New OrigemLancamento("FCPRDFSASE")
    Public Shared ReadOnly FCRECCOL5 As New OrigemLancamento("FCRECCOL5")
    Public Shared ReadOnly FCRECCOL6 As New OrigemLancamento("FCRECCOL6")
    Public Shared ReadOnly FCREQMATE As New OrigemLancamento("FCREQMATE")
    Public Shared ReadOnly FCREQPES As New OrigemLancamento("FCREQPES")
    ''' <summary>
    ''' FOLHASV is also a prefix of the three codes after it, so a prefix test on it takes all four.
    ''' </summary>
    Public Shared ReadOnly FOLHASV As New OrigemLancamento("FOLHASV")
    Public Shared ReadOnly FOLHASVAUTPAG As New OrigemLancamento("FOLHASVAUTPAG")
    Public Shared ReadOnly FOLHASVCAB As New OrigemLancamento("FOLHASVCAB")
    Public Shared ReadOnly FOLHASVCOMP As New OrigemLancamento("FOLHASVCOMP")
    Public Shared ReadOnly GUIASCOMPREC As New OrigemLancamento("GUIASCOMPREC")
    Public Shared ReadOnly GUIASMCRAUTPAG As New OrigemLancamento("GUIASMCRAUTPAG")
    Public Shared ReadOnly GUIASMRPSAUTPAG As New OrigemLancamento("GUIASMRPSAUTPAG")
    Public Shared ReadOnly GUIASPAUTPAG As New OrigemLancamento("GUIASPAUTPAG")
    Public Shared ReadOnly GUIASPES As New OrigemLancamento("GUIASPES")
    Public Shared ReadOnly GUIASREPSALDO As New OrigemLancamento("GUIASREPSALDO")
    Public Shared ReadOnly IMOBILIZADO As New OrigemLancamento("IMOBILIZADO")
    Public Shared ReadOnly ORCDESPANUL As New OrigemLancamento("ORCDESPANUL")
    Public Shared ReadOnly ORCDESPCRED As New OrigemLancamento("ORCDESPCRED")
    Public Shared ReadOnly ORCDESPDOTCAT As New OrigemLancamento("ORCDESPDOTCAT")
    Public Shared ReadOnly ORCDESPDOTDESCAT As New OrigemLancamento("ORCDESPDOTDESCAT")
    Public Shared ReadOnly ORCDESPINIC As New OrigemLancamento("ORCDESPINIC")
    Public Shared ReadOnly ORCDESPREF As New OrigemLancamento("ORCDESPREF")
    Public Shared ReadOnly ORCRECANUL As New OrigemLancamento("ORCRECANUL")
    Public Shared ReadOnly ORCRECCRED As New OrigemLancamento("ORCRECCRED")
    Public Shared ReadOnly ORCRECINIC As New OrigemLancamento("ORCRECINIC")
    Public Shared ReadOnly ORCRECREF As New OrigemLancamento("ORCRECREF")
    ''' <summary>
    ''' RDF begins each of the six codes from here to RDFTRANSFARM, so a prefix test on "RDF"
    ''' matches all six while an exact comparison matches one.
    ''' </summary>
    Public Shared ReadOnly RDF As New OrigemLancamento("RDF")
    Public Shared ReadOnly RDFAUT As New OrigemLancamento("RDFAUT")
    Public Shared ReadOnly RDFLIBERTMONT As New OrigemLancamento("RDFLIBERTMONT")
    Public Shared ReadOnly RDFRELNEC As New OrigemLancamento("RDFRELNEC")
    Public Shared ReadOnly RDFREPSALDO As New OrigemLancamento("RDFREPSALDO")
    Public Shared ReadOnly RDFTRANSFARM As New OrigemLancamento("RDFTRANSFARM")
    Public Shared ReadOnly RECEITAARR As New OrigemLancamento("RECEITAARR")
    Public Shared ReadOnly RECEITANAOCOBRADA As New OrigemLancamento("RECEITANAOCOBRADA")
    Public Shared ReadOnly REGMANUAL As New OrigemLancamento("REGMANUAL")
    Public Shared ReadOnly RELNEC As New OrigemLancamento("RELNEC")
    Public Shared ReadOnly RELNECENCERR As New OrigemLancamento("RELNECENCERR")
    Public Shared ReadOnly REQMATE As New OrigemLancamento("REQMATE")
    Public Shared ReadOnly REQPES As New OrigemLancamento("REQPES")
    Public Shared ReadOnly SALDOSFF As New OrigemLancamento("SALDOSFF")
    Public Shared ReadOnly SIEXIST As New OrigemLancamento("SIEXIST")

End Class
