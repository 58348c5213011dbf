' Carries one communicated staff absence, with its identifiers, type, authorisation, time counts,
' decision and dates kept as text. A single constructor assigns every field.
' ComparadorDTOFaltaComunicada orders these records by date. It uses DataFalta, falling back to
' DataFaltaComunicada when the absence date is blank or "--", and puts later dates first.
Namespace DALDTOs
Public Class DTOFaltaComunicada

    Public Sub New(ByVal idFaltaFuncionario As Integer, ByVal idComunicacaoFalta As Integer, ByVal idPessoal As Integer, ByVal grupoComunicacao As Integer, ByVal docente As String, ByVal processo As Integer, ByVal nome As String, ByVal entregouPlano As Boolean, ByVal tipoFalta As String, ByVal autorizacao As String, ByVal tempos As Integer, ByVal horas As Integer, ByVal meioDia As Boolean, ByVal deferido As Boolean, ByVal despacho As String, ByVal dataFalta As String, ByVal dataFaltaComunicada As String, ByVal observacoesSA As String, ByVal motivoNAutorizacaoFalta As String)
        Me.IdFaltaFuncionario = idFaltaFuncionario
        Me.IdComunicacaoFalta = idComunicacaoFalta
        Me.IdPessoal = idPessoal
        Me.GrupoComunicacao = grupoComunicacao
        Me.Docente = docente
        Me.Processo = processo
        Me.Nome = nome
        Me.EntregouPlano = entregouPlano
        Me.TipoFalta = tipoFalta
        Me.Autorizacao = autorizacao
        Me.Tempos = tempos
        Me.Horas = horas
        Me.MeioDia = meioDia
        Me.Deferido = deferido
        Me.Despacho = despacho
        Me.DataFalta = dataFalta
        Me.DataFaltaComunicada = dataFaltaComunicada
        Me.ObservacoesSA = observacoesSA
        Me.MotivoNAutorizacaoFalta = motivoNAutorizacaoFalta
    End Sub

    Public Property IdFaltaFuncionario As Integer


    Public Property IdComunicacaoFalta As Integer


    Public Property IdPessoal As Integer

    Public Property GrupoComunicacao As Integer

    Public Property Docente As String

    Public Property Processo As Integer

    Public Property Nome As String

    Public Property EntregouPlano As Boolean

    Public Property TipoFalta As String

    Public Property Autorizacao As String

    Public Property Tempos As Integer

    Public Property Horas As Integer

    Public Property MeioDia As Boolean

    Public Property Deferido As Boolean

    Public Property Despacho As String

    Public Property DataFalta As String

    Public Property DataFaltaComunicada As String


    Public Property ObservacoesSA As String

    Public Property MotivoNAutorizacaoFalta As String

End Class
''' <summary>
''' Used as an IComparer for sorting lists of communicated absences newest first.
''' </summary>
Public Class ComparadorDTOFaltaComunicada

    Implements IComparer(Of DTOFaltaComunicada)


    Public Function Compare(ByVal x As DTOFaltaComunicada, ByVal y As DTOFaltaComunicada) As Integer Implements IComparer(Of DTOFaltaComunicada).Compare

        Dim ordenacao As Integer
        Dim dataX As String = x.DataFalta
        ' In Visual Basic a Nothing string also equals "", so a missing DataFalta falls back too.
        If dataX = "" Or dataX = "--" Then
            dataX = x.DataFaltaComunicada
        End If
        Dim dataY As String = y.DataFalta
        If dataY = "" Or dataY = "--" Then
            dataY = y.DataFaltaComunicada
        End If

        ' Identical strings count as equal without parsing; only differing strings are converted
        ' with GLOBAL_.UtilService.CDateMinha.
        If dataX = dataY Then

            ordenacao = 0

        Else
            If GLOBAL_.UtilService.CDateMinha(dataX) < GLOBAL_.UtilService.CDateMinha(dataY) Then
                ' Returning 1 when x is the earlier date places x after y, so a sort puts the most
                ' recent absence first.
                ordenacao = 1
            ElseIf GLOBAL_.UtilService.CDateMinha(dataX) > GLOBAL_.UtilService.CDateMinha(dataY) Then
                ordenacao = -1
            End If
        End If

        ' If the strings differ but convert to the same date, neither branch runs and ordenacao
        ' keeps its initial 0.
        Return ordenacao

    End Function
End Class
End Namespace
