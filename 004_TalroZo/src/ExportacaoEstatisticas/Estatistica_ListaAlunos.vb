' Carries one student's record for a statistics export. School and grouping identification come
' through IDadosEstatisticos, alongside address, postal code, support flags, course, class and
' nationality and birthplace fields for the student, the EE side and both parents. TurmaExtenso
' builds a display label from AnoTurma and Turma. Both age functions build a reference day in the
' AnoLetivo year and pass it with DataNascimento to the shared CalculaIdade helper, so
' DataNascimento and AnoLetivo must be set before either is called.
Namespace ExportacaoEstatisticas
Public Class Estatistica_ListaAlunos : Implements Interfaces.IDadosEstatisticos
    Public Property AnoLetivo As Integer Implements Interfaces.IDadosEstatisticos.AnoLetivo
    Public Property CodigoAgrupamento As Integer Implements Interfaces.IDadosEstatisticos.CodigoAgrupamento
    Public Property CodigoEscola As Integer Implements Interfaces.IDadosEstatisticos.CodigoEscola
    Public Property CodigoMunicipio As Integer Implements Interfaces.IDadosEstatisticos.CodigoMunicipio
    Public Property NomeAgrupamento As String
    Public Property NomeEscola As String

    Public Property CodigoAluno As String
    Public Property Freguesia As String
    Public Property CodigoFreguesia As String
    Public Property Concelho As String
    Public Property CodigoConcelho As String
    Public Property Distrito As String
    Public Property Residencia As String
    Public Property CodPostal4 As Integer
    Public Property CodPostal3 As Integer
    Public Property CodPostalLocalidade As String
    Public Property EscalaoASE As String
    Public Property NEE As Boolean
    Public Property DataNascimento As Date
    ''' <summary>
    ''' Idade15Setembro and Idade31Dezembro are not filled by the Calcula functions below, which
    ''' only return a value that a caller must assign here.
    ''' </summary>
    Public Property Idade15Setembro As Integer
    Public Property Idade31Dezembro As Integer

    Public Property SiglaNacionalidadeEE As String
    Public Property NacionalidadeEE As String
    Public Property SiglaNaturalidadeEE As String
    Public Property NaturalidadeEE As String
    Public Property FreguesiaEE As String
    Public Property CodigoFreguesiaEE As String
    Public Property ConcelhoEE As String
    Public Property CodigoConcelhoEE As String
    Public Property CodPostal4EE As Integer
    Public Property CodPostal3EE As Integer
    Public Property CodPostalLocalidadeEE As String

    Public Property CEI As Boolean
    Public Property Redutor As Boolean
    Public Property PIEF As Boolean
    Public Property PCA As Boolean
    Public Property Curso As String

    Public Property SiglaNacionalidadePai As String
    Public Property NacionalidadePai As String
    Public Property SiglaNaturalidadePai As String
    Public Property NaturalidadePai As String

    Public Property SiglaNacionalidadeMae As String
    Public Property NacionalidadeMae As String
    Public Property SiglaNaturalidadeMae As String
    Public Property NaturalidadeMae As String

    Public Property SiglaNacionalidade As String
    Public Property Nacionalidade As String
    Public Property SiglaNaturalidade As String
    Public Property Naturalidade As String

    Public Property AnoTurma As String
    Public Property Turma As String
    Public Property AnoMatriculaAluno As String
    Public Property NivelEnsino As String
    ''' <summary>
    ''' Joins year and class with one space, so AnoTurma "7" and Turma "A" give "7 A". A Nothing
    ''' part formats as empty text, which leaves a stray leading or trailing space.
    ''' </summary>
    Public ReadOnly Property TurmaExtenso As String
        Get
            Return String.Format("{0} {1}", Me.AnoTurma, Me.Turma)
        End Get
    End Property

    Public Function CalculaIdade15Stembro() As Integer
        ' A zero or negative AnoLetivo returns 0 instead of an age, so 0 also stands for an unset
        ' year. A year above 9999 would make the Date constructor throw.
        If (Me.AnoLetivo > 0) Then
            ' The reference day is 15 September of the AnoLetivo year, so AnoLetivo N measures the
            ' age on 15 September of year N.
            Dim _data As New Date(Me.AnoLetivo, 9, 15)
            Return Me.CalculaIdade(_data)
        End If
        Return 0
    End Function

    Public Function CalculaIdade31Dezembro() As Integer
        If (Me.AnoLetivo > 0) Then
            ' Uses the same guard and flow as the September function, with the reference day moved
            ' to 31 December of the AnoLetivo year.
            Dim _data As New Date(Me.AnoLetivo, 12, 31)
            Return Me.CalculaIdade(_data)
        End If
        Return 0
    End Function

    Private Function CalculaIdade(ByVal data As Date) As Integer
        ' A new UtilService is created on every call, and the age logic lives there, taking the
        ' birth date first and the reference date second. A DataNascimento left at its default
        ' Date value is passed through without any check.
        Dim utilService As New GLOBAL_.UtilService()
        Return utilService.CalculaIdade(Me.DataNascimento, data)
    End Function
End Class
End Namespace
