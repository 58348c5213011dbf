''' <summary>
''' Holds the student, course and final-exam data used to fill one certificate, all supplied at once
''' through the constructor. Most values are strings stored exactly as given. The identity-document
''' issue date is the exception: it is kept in a private field and exposed read-only through a check
''' that can replace it with a placeholder. The four subject lists are stored as the same list
''' references the caller passes in.
''' </summary>
Public Class CertificadoPrinterInfoAluno

    Public Property Aluno As String
    Public Property Concelho As String
    Public Property DataNascimento As String
    Public Property NumBI_CC As String
    Public Property ArquivoDeIdentificacao As String
    ''' <summary>
    ''' Written only by the constructor, so the issue date cannot change after construction and is
    ''' read only through the property below.
    ''' </summary>
    Private _DataEmissaoDocIdentificacao As String
    Public ReadOnly Property DataEmissaoDocIdentificacao As String
        Get
            ' A new UtilService is created on every read, so the EData check runs each time the
            ' property is accessed.
            Dim UService As New GLOBAL_.UtilService()
            If Not UService.EData(_DataEmissaoDocIdentificacao) Then
                ' Spaced dashes are printed in place of the date whenever EData returns False for
                ' the stored value.
                Return "--    --    --"
            Else
                Return _DataEmissaoDocIdentificacao
            End If
        End Get
    End Property
    Public Property Escola As String
    Public Property SaidaProfissional As String
    Public Property Nivel As String
    Public Property Tipo As String
    Public Property AprovadoPor As String
    Public Property DataProvaAvaliacaoFinal As String
    Public Property ClassificacaoProvaAvaliacaoFinal As String
    Public Property DataConclusao As String
    Public Property Local As String
    Public Property Dia As String
    Public Property Mes As String
    Public Property Ano As String

    ''' <summary>
    ''' The constructor takes lCientifica and lSocioCultural before lModulos1 and lModulos2, so
    ''' callers must follow that parameter order.
    ''' </summary>
    Public Property LModulos1 As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij)
    Public Property LModulos2 As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij)
    Public Property LCientifica As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij)
    Public Property LSocioCultural As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij)

    ''' <summary>
    ''' These four numbers are not set by the constructor and stay 0 until the caller assigns them.
    ''' </summary>
    Public Property CargaTotal As Integer
    Public Property NotaFct As Double
    Public Property Media As Double
    Public Property NotaPaf As Double

    Public Sub New(ByVal aluno As String, ByVal concelho As String, ByVal dataNascimento As String, ByVal numBI_CC As String, ByVal arquivoDeIdentificacao As String, ByVal dataEmissaoDocIdentificacao As String, ByVal escola As String, ByVal saidaProfissional As String, ByVal nivel As String, ByVal tipo As String, ByVal aprovadoPor As String, ByVal dataProvaAvaliacaoFinal As String, ByVal classificacaoProvaAvaliacaoFinal As String, ByVal dataConclusao As String, ByVal local As String, ByVal dia As String, ByVal mes As String, ByVal ano As String, ByVal lCientifica As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij), ByVal lSocioCultural As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij), ByVal lModulos1 As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij), ByVal lModulos2 As List(Of DALDTOs.DTOHabilitacoesDisciplinaProfij))
        Me.Aluno = aluno
        Me.Concelho = concelho
        Me.DataNascimento = dataNascimento
        Me.NumBI_CC = numBI_CC
        Me.ArquivoDeIdentificacao = arquivoDeIdentificacao
        ' This one goes straight to the backing field because DataEmissaoDocIdentificacao has no
        ' setter.
        Me._DataEmissaoDocIdentificacao = dataEmissaoDocIdentificacao
        Me.Escola = escola
        Me.SaidaProfissional = saidaProfissional
        Me.Nivel = nivel
        Me.Tipo = tipo
        Me.AprovadoPor = aprovadoPor
        Me.DataProvaAvaliacaoFinal = dataProvaAvaliacaoFinal
        Me.ClassificacaoProvaAvaliacaoFinal = classificacaoProvaAvaliacaoFinal
        Me.DataConclusao = dataConclusao
        Me.Local = local
        Me.Dia = dia
        Me.Mes = mes
        Me.Ano = ano
        Me.LModulos1 = lModulos1
        Me.LModulos2 = lModulos2
        Me.LCientifica = lCientifica
        Me.LSocioCultural = lSocioCultural
    End Sub
End Class
