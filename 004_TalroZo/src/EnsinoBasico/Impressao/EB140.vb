' Builds one report file from a single query. The Dados options go to ImprimeEB140, the returned
' rows become typed Formula objects for the EB140 report, and the report is exported in the chosen
' format.
Imports i9.Services
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace EnsinoBasico.Impressao
Public Class EB140
    Public Class Dados
        Public Property IDProfessor As Integer
        Public Property IDTurma As Integer
        Public Property Inicio1P As Date
        Public Property Fim3P As Date
        Public Property AnoLectivo As Integer
        Public Property IDRelatorio As String
        Public Property TipoFicheiro As DownloadContentType
        Public Property App As AppItem = AppItem.EnsinoBasico
        Public Property AnoCurricular123 As Boolean = False
    End Class
    Public Function Imprimir(_dados As Dados) As Byte()
        Dim _service As New ImpressoesServiceNovoLayout
        Dim _listagem = _service.ImprimeEB140(_dados.IDProfessor, _dados.IDTurma, _dados.Inicio1P, _dados.Fim3P, _dados.AnoLectivo, _dados.App, _dados.AnoCurricular123)

        ' An empty listing ends the call before any report is built, so callers must handle
        ' Nothing.
        If _listagem.Rows.Count = 0 Then Return Nothing

        ' A null or empty IDRelatorio falls back to "EB140".
        Dim _relatorio = New Relatorios.Alunos.EB140(If(String.IsNullOrEmpty(_dados.IDRelatorio), "EB140", _dados.IDRelatorio))

        Dim _formulas = _listagem.ToTypedList(Of Relatorios.Alunos.EB140.Formula)()
        _relatorio.SetToReport(_formulas)

        Return Export(_relatorio, _dados.TipoFicheiro)
    End Function


End Class
End Namespace
