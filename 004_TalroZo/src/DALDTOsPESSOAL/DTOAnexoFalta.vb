Namespace DALDTOsPESSOAL
''' <summary>
''' A document attached to an absence justification (or to a training action): its key, name,
''' description and bytes, and what it belongs to.
''' </summary>
Public Class DTOAnexoFalta

    ''' <summary>
    ''' _PKAnexo, _NomeAnexo, _DescricaoAnexo and _Anexo are the four values that both constructors
    ''' set.
    ''' </summary>
    Public Property _PKAnexo As Integer
    Public Property _NomeAnexo As String
    Public Property _DescricaoAnexo As String
    Public Property _Anexo As Byte()
    ''' <summary>
    ''' These three nullable links stay Nothing unless the seven-argument constructor is used. An
    ''' attachment can therefore be tied to a communication, a group or a justification, or to none
    ''' of them.
    ''' </summary>
    Public Property _IdComunicacaoFalta As Integer?
    Public Property _GrupoComunicacao As Integer?
    Public Property _Fk_JustificacaoFalta As Integer?

    Public Sub New(ByVal PKAnexo As Integer, ByVal NomeAnexo As String, ByVal DescricaoAnexo As String, ByVal Anexo As Byte())
        Me._PKAnexo = PKAnexo
        Me._NomeAnexo = NomeAnexo
        Me._DescricaoAnexo = DescricaoAnexo
        ' The byte array is stored by reference, not copied, so later changes to the caller's
        ' array show through _Anexo.
        Me._Anexo = Anexo
    End Sub

    ''' <summary>
    ''' This constructor sets the same values as the four-argument one, plus the three owner links,
    ''' and each link may be Nothing. The parameter FkJustificacaoFalta lands in
    ''' _Fk_JustificacaoFalta.
    ''' </summary>
    Public Sub New(ByVal PKAnexo As Integer, ByVal NomeAnexo As String, ByVal DescricaoAnexo As String, ByVal Anexo As Byte(), ByVal IdComunicacaoFalta As Integer?, ByVal GrupoComunicacao As Integer?, ByVal FkJustificacaoFalta As Integer?)
        Me._PKAnexo = PKAnexo
        Me._NomeAnexo = NomeAnexo
        Me._DescricaoAnexo = DescricaoAnexo
        Me._Anexo = Anexo
        Me._IdComunicacaoFalta = IdComunicacaoFalta
        Me._GrupoComunicacao = GrupoComunicacao
        Me._Fk_JustificacaoFalta = FkJustificacaoFalta
    End Sub

End Class

End Namespace
