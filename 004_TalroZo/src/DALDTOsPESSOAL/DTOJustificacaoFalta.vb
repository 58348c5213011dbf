Namespace DALDTOsPESSOAL
''' <summary>
''' The justification of a staff absence: the text, whether it was accepted (and when), the
''' authorisation notes, the communication group, and its attachments.
''' </summary>
Public Class DTOJustificacaoFalta

    Public Property _PKJustificacaoFalta As Integer
    Public Property _FKFaltaFuncionario As Integer
    Public Property _Justificacao As String
    Public Property _ListaAnexos As List(Of DTOAnexoFalta)
    Public Property _JustificacaoAceite As Boolean
    Public Property _ObservacoesAutorizacao As String
    Public Property GrupoComunicacao As Integer?
    ''' <summary>
    ''' _DataJustificacaoAceite is Nothing while there is no acceptance date. The constructor sets
    ''' it independently of _JustificacaoAceite, and nothing here ties the two together.
    ''' </summary>
    Public Property _DataJustificacaoAceite As Date?

    ''' <summary>
    ''' The empty constructor leaves _ListaAnexos as Nothing and every other field at its default.
    ''' Code that fills the object afterwards must create the list before adding attachments.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' ListaAnexos is stored by reference, so the justification and the caller share one list of
    ''' attachments.
    ''' </summary>
    Public Sub New(ByVal PKJustificacaoFalta As Integer, ByVal FKFaltaFuncionario As Integer, ByVal Justificacao As String, ByVal ListaAnexos As List(Of DTOAnexoFalta), ByVal JustificacaoAceite As Boolean, ByVal ObservacoesAutorizacao As String, ByVal GrupoComunicacao As Integer?, ByVal DataJustificacaoAceite As Date?)
        Me._PKJustificacaoFalta = PKJustificacaoFalta
        Me._FKFaltaFuncionario = FKFaltaFuncionario
        Me._Justificacao = Justificacao
        Me._ListaAnexos = ListaAnexos
        Me._JustificacaoAceite = JustificacaoAceite
        Me._ObservacoesAutorizacao = ObservacoesAutorizacao
        ' Me. is required here because the parameter has the same name as the property. Without
        ' it, the parameter would be assigned to itself and the property would stay Nothing.
        Me.GrupoComunicacao = GrupoComunicacao
        Me._DataJustificacaoAceite = DataJustificacaoAceite
    End Sub

End Class

End Namespace
