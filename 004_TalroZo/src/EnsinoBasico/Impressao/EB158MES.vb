' Prints a monthly attendance map with one page per class, all gathered in a single report book
' that is exported in the requested format. For each class, EB158 lists the month's rows, and the
' rows are sorted by the chosen pupil-order option. A Formula is then filled with the header, the
' rows, the attendance totals and the class director's name before the page is added. One EB158
' instance serves every class.
Imports i9.Services
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Reflection
Imports MilaLia.Reporting
Namespace EnsinoBasico.Impressao
Public Class EB158MES
    '12/04/2016 - Relatório foi convertido para TR
    Public Class MyData
        Public Property IDRelatorio As String
        Public Property FK_Turmas As List(Of Integer)
        Public Property AnoLetivo As Integer
        Public Property MesNumero As Integer
        Public Property OrdenarPautaAlfabeticamente As Boolean
        Public Property NumPautaTurmaProcesso As Boolean
        Public Property Formato As DownloadContentType
    End Class
    Public Function Imprimir(ByVal data As MyData) As Byte()


        Dim _rBook As New Telerik.Reporting.ReportBook()
        Dim _EB158 As New EB158

        Dim _service = New TurmaService()

        For Each TurmaID In data.FK_Turmas
            Dim _turmaId = TurmaID


            Dim _relatorio As New Relatorios.Alunos.EB158AA.Relatorio(data.IDRelatorio)
            Dim _formula As New Relatorios.Alunos.EB158AA.Formula()
            _formula.Turma = _service.DaNomeTurmaComAno(_turmaId)
            Dim _ano As Integer = data.AnoLetivo
            ' Months before September belong to the second calendar year of the school year.
            ' AnoLetivo 2015 with MesNumero 3 gives 2016, shown as 2016/03, while month 10 stays
            ' in 2015.
            If data.MesNumero < 9 Then _ano += 1
            _formula.Mes_Ano = "MAPA DE FREQUÊNCIA DO MÊS - {0}/{1}".FormatWith(_ano, data.MesNumero.ToString.PadLeft(2, "0"c))
            Dim _listagem As DataTable = _EB158.Listar(_turmaId, data.MesNumero)

            ' One class with no rows returns Nothing for the whole call, dropping any pages
            ' already added.
            If _listagem.Rows.Count = 0 Then Return Nothing

            ' Alphabetical order takes priority over process number; with neither option set, rows
            ' follow Numero.
            If data.OrdenarPautaAlfabeticamente Then
                _listagem = _listagem.Sort("Nome", True).ToTable
                _listagem.AcceptChanges()
            ElseIf data.NumPautaTurmaProcesso Then
                _listagem = _listagem.Sort("NumProc", True).ToTable
                _listagem.AcceptChanges()
            Else
                _listagem = _listagem.Sort("Numero", True).ToTable
                _listagem.AcceptChanges()
            End If

            _formula.LinhasPresenca = _listagem.ToTypedList(Of Relatorios.Alunos.EB158AA.Formula.Dados)()


            _relatorio.SetToReport(_formula)
            ' colocar totais de presenças

            Dim lista1 = _formula.[GetType].GetProperties().[Select](Function(x) x.Name).ToList()

            ' Each totals entry whose key names a writable Formula property is written there as
            ' text, matched by name through reflection.
            For Each obj In _EB158.TotaisPresencas
                If lista1.Contains(obj.Key) AndAlso _formula.GetType.GetProperty(obj.Key).CanWrite Then
                    _formula.GetType.GetProperty(obj.Key).SetValue(_formula, obj.Value.ToString, Nothing)
                End If
            Next

            _formula.Tpresenca = _EB158.TotaisPresencas("Tpresencas")
            _formula.Professor = _service.DaDadosDirectorTurma(_turmaId).Nome
            ' Applied again so the page carries the totals and director name set after the first
            ' call.
            _relatorio.SetToReport(_formula)
            _rBook.AddPage(_relatorio)
        Next
        Return Export(_rBook, data.Formato)
    End Function


End Class
End Namespace
