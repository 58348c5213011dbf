' Holds one person's performance record, with identifiers, name, Nif and one text evaluation for
' each of three fixed years, all filled positionally by the constructor.
Namespace DALDTOsPESSOAL
Public Class DTOFinancasDesempenho

    Public Property _PKFinancasDesempenho As Int32
    Public Property _FKPessoal As Int32
    Public Property _NumProcesso As Int32
    Public Property _Nome As String
    Public Property _Avaliacao2011 As String
    Public Property _Avaliacao2012 As String
    Public Property _Avaliacao2013 As String
    Public Property _Nif As String

    Public Sub New(ByVal PKFinancasDesempenho As Int32, ByVal FKPessoal As Int32, ByVal NumProcesso As Int32, ByVal Nome As String, ByVal Avaliacao2011 As String, ByVal Avaliacao2012 As String, ByVal Avaliacao2013 As String, ByVal Nif As String)
        ' The properties themselves are named with a leading underscore, so these assignments go
        ' through the property setters rather than backing fields.
        _PKFinancasDesempenho = PKFinancasDesempenho
        _FKPessoal = FKPessoal
        _NumProcesso = NumProcesso
        _Nome = Nome
        _Avaliacao2011 = Avaliacao2011
        _Avaliacao2012 = Avaliacao2012
        _Avaliacao2013 = Avaliacao2013
        _Nif = Nif
    End Sub

End Class
End Namespace
