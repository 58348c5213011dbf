Namespace DALDTOs
''' <summary>
''' A staff member's teaching activity as the staff record edits it: support and class hours by level,
''' non-teaching hours, the hours of each kind of course, the criminal-record certificate and the
''' timetable's notes.
''' </summary>
Public Class DTODadosFuncActivProfissional

    ''' <summary>
    ''' The Apoio and Horas properties hold whole-number support and class hours for pre-school, the
    ''' 1st, 2nd and 3rd cycles and secondary. Nothing in this class adds them up, or ties
    ''' HorasLectivas or HorasNLectivas to the per-level values.
    ''' </summary>
    Public Property ApoioPre As Integer
    Public Property Apoio1Ciclo As Integer
    Public Property Apoio2Ciclo As Integer
    Public Property Apoio3Ciclo As Integer
    Public Property ApoioSec As Integer
    Public Property HorasPre As Integer
    Public Property Horas1Ciclo As Integer
    Public Property Horas2Ciclo As Integer
    Public Property Horas3Ciclo As Integer
    Public Property HorasSec As Integer
    Public Property HorasNLectivas As Integer
    Public Property HorasLectivas As Integer
    ''' <summary>
    ''' From _HorarioDoCiclo onward the properties start with an underscore, but the matching
    ''' constructor parameters do not (HorarioDoCiclo is stored in _HorarioDoCiclo). The twelve
    ''' properties before this one have exactly the same names as their parameters.
    ''' </summary>
    Public Property _HorarioDoCiclo As Integer
    Public Property _HorasAEC As Integer
    Public Property _HorasCoadjuvacao As Integer
    Public Property _HorasCEF As Integer
    Public Property _HorasEFA As Integer
    Public Property _HorasProfissional As Integer
    Public Property _HorasVocacional As Integer
    Public Property _HorasCQEP As Integer
    Public Property _HorasPIEF As Integer
    ''' <summary>
    ''' The certificate's issue and validity dates are Strings, so checking whether the certificate
    ''' is still valid needs a parse first. _RegCriminalAnexoId is an integer id stored as given.
    ''' </summary>
    Public Property _RegCriminalDescricao As String
    Public Property _RegCriminalDataEmissao As String
    Public Property _RegCriminalDataValidade As String
    Public Property _RegCriminalAnexoId As Integer
    Public Property _ObservacaoDoHorario As String

    ''' <summary>
    ''' For the first twelve assignments the parameter has the same name as the property, so Me. is
    ''' required to reach the property. Without it, the parameter would be assigned to itself. The
    ''' underscore-named assignments that follow would still work without Me., because their names
    ''' differ.
    ''' </summary>
    Public Sub New(ByVal ApoioPre As Integer, ByVal Apoio1Ciclo As Integer, ByVal Apoio2Ciclo As Integer, ByVal Apoio3Ciclo As Integer, ByVal ApoioSec As Integer, ByVal HorasPre As Integer, ByVal Horas1Ciclo As Integer, ByVal Horas2Ciclo As Integer, ByVal Horas3Ciclo As Integer, ByVal HorasSec As Integer, ByVal HorasNLectivas As Integer, ByVal HorasLectivas As Integer, ByVal HorarioDoCiclo As Integer, ByVal HorasAEC As Integer, ByVal HorasCoadjuvacao As Integer, ByVal HorasCEF As Integer, ByVal HorasEFA As Integer, ByVal HorasProfissional As Integer, ByVal HorasVocacional As Integer, ByVal HorasCQEP As Integer, ByVal HorasPIEF As Integer, ByVal RegCriminalDescricao As String, ByVal RegCriminalDataEmissao As String, ByVal RegCriminalDataValidade As String, ByVal RegCriminalAnexoId As Integer, ByVal ObservacaoDoHorario As String)
        Me.ApoioPre = ApoioPre
        Me.Apoio1Ciclo = Apoio1Ciclo
        Me.Apoio2Ciclo = Apoio2Ciclo
        Me.Apoio3Ciclo = Apoio3Ciclo
        Me.ApoioSec = ApoioSec
        Me.HorasPre = HorasPre
        Me.Horas1Ciclo = Horas1Ciclo
        Me.Horas2Ciclo = Horas2Ciclo
        Me.Horas3Ciclo = Horas3Ciclo
        Me.HorasSec = HorasSec
        Me.HorasNLectivas = HorasNLectivas
        Me.HorasLectivas = HorasLectivas
        Me._HorarioDoCiclo = HorarioDoCiclo
        Me._HorasAEC = HorasAEC
        Me._HorasCoadjuvacao = HorasCoadjuvacao
        Me._HorasCEF = HorasCEF
        Me._HorasEFA = HorasEFA
        Me._HorasProfissional = HorasProfissional
        Me._HorasVocacional = HorasVocacional
        Me._HorasCQEP = HorasCQEP
        Me._HorasPIEF = HorasPIEF
        Me._RegCriminalDescricao = RegCriminalDescricao
        Me._RegCriminalDataEmissao = RegCriminalDataEmissao
        Me._RegCriminalDataValidade = RegCriminalDataValidade
        Me._RegCriminalAnexoId = RegCriminalAnexoId
        Me._ObservacaoDoHorario = ObservacaoDoHorario
    End Sub

End Class

End Namespace
