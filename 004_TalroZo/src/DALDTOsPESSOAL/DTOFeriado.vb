Namespace DALDTOsPESSOAL
''' <summary>
''' One holiday of the staff calendar: its day (as text, dd-MM-yyyy, and as a date), its name and kind.
''' </summary>
Public Class DTOFeriado

    Public Property _PKFeriado As Integer
    Public Property _DataFeriado As String
    Public Property _DataFeriadoDate As Date
    Public Property _Descricao As String
    Public Property _FeriadoFixo As Boolean
    Public Property _FeriadoNacional As Boolean
    Public Property _FeriadoMunicipal As Boolean

    Public Sub New(ByVal PKFeriado As Integer, ByVal DataFeriado As Date, ByVal Descricao As String, ByVal FeriadoFixo As Boolean,
                   ByVal FeriadoNacional As Boolean, ByVal FeriadoMunicipal As Boolean)
        _PKFeriado = PKFeriado
        _DataFeriadoDate = DataFeriado.Date
        _DataFeriado = DataFeriado.ToString("dd-MM-yyyy")
        _Descricao = Descricao
        _FeriadoFixo = FeriadoFixo
        _FeriadoNacional = FeriadoNacional
        _FeriadoMunicipal = FeriadoMunicipal
    End Sub

End Class
End Namespace
