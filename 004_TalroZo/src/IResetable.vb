''' <summary>
''' Declares Reset, UpdateSource and Init by year, escolaAcores flag and school NIF.
''' </summary>
Public Interface IResetable
    Sub Reset()
    Sub UpdateSource()
    Sub Init(anoLetivo As Integer, escolaAcores As Boolean, nifEscola As String)
End Interface
