' Carries one staff export record: its key, a school or grouping code, the export date as text,
' the calendar year, the school year as text, the month, and the list of log entries for that
' export.
Namespace DALDTOsPESSOAL
Public Class DTOExpPessoalIGEFE

    Public Property PK_Exportacao As Integer

    Public Property Data_Exportacao As String

    Public Property Codigo_EscolaAgrup As String

    Public Property AnoCivil_Exportacao As Integer

    Public Property AnoEscolar_Exportacao As String

    Public Property Mes_Exportacao As Integer

    ''' <summary>
    ''' The list reference is kept as passed, so a null stays null and items the caller adds later
    ''' appear here.
    ''' </summary>
    Public Property Exportacao_LOG As List(Of DTOExpPessoalIGEFELOG)

    ''' <summary>
    ''' The school code comes before the export date here, unlike the property order, so callers
    ''' passing arguments by position must follow this signature.
    ''' </summary>
    Public Sub New(ByVal PKExportacao As Integer, ByVal CodigoEscolaAgrup As String, ByVal DataExportacao As String,
                   ByVal AnoCivilExportacao As Integer, ByVal AnoEscolarExportacao As String, ByVal MesExportacao As Integer,
                   ByVal ExportacaoLOG As List(Of DTOExpPessoalIGEFELOG))
        Me.PK_Exportacao = PKExportacao
        Me.Data_Exportacao = DataExportacao
        Me.Codigo_EscolaAgrup = CodigoEscolaAgrup
        Me.AnoCivil_Exportacao = AnoCivilExportacao
        Me.AnoEscolar_Exportacao = AnoEscolarExportacao
        Me.Mes_Exportacao = MesExportacao
        Me.Exportacao_LOG = ExportacaoLOG
    End Sub

End Class
End Namespace
