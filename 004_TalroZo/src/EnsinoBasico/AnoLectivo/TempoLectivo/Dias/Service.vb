Imports InovarDal
Imports InovarDal.IdentOrmModel

Namespace EnsinoBasico.AnoLectivo.TempoLectivo.Dias
    ''' <summary>
    ''' The lective dates of a school year, or of one class of it: the working days (Monday to Friday, not a holiday
    ''' of the year) inside the three terms. Subclasses give a class its own dates (the professional classes').
    ''' </summary>
    Public Class Service

        Protected Friend _AnoLectivo As Integer
        Protected Friend _IdTurma As Integer
        Private _DatasLectivas As List(Of Date)
        Private _Feriados As Dictionary(Of DateTime, String)

        Public Sub New(ByVal anoLectivo As Integer)
            Me.New(anoLectivo, 0)
        End Sub

        Public Sub New(ByVal anoLectivo As Integer, ByVal idTurma As Integer)
            _AnoLectivo = anoLectivo
            _IdTurma = idTurma
        End Sub

        ''' <summary>
        ''' The class's lective dates when a class was given, otherwise the school year's; read once, in date order.
        ''' </summary>
        Public ReadOnly Property DatasLectivas As List(Of Date)
            Get
                If _DatasLectivas Is Nothing Then
                    _DatasLectivas = If(_IdTurma > 0, ListarDatasLectivasTurma(), ListarDatasLectivas()).Distinct().OrderBy(Function(x) x).ToList()
                End If
                Return _DatasLectivas
            End Get
        End Property

        Public Function ListarSeEDataLectiva(ByVal data As Date) As Boolean
            Return DatasLectivas.Contains(data.Date)
        End Function

        Protected Friend Overridable Function ListarDatasLectivasTurma() As List(Of Date)
            Return ListarDatasLectivas()
        End Function

        ''' <summary>
        ''' The working days of the three terms of the school year (school 1); none when the year is not set up.
        ''' </summary>
        Protected Friend Overridable Function ListarDatasLectivas() As List(Of Date)
            Dim ano = DALIDENT.DB.Select().From(DALIDENT.AnoLectivo.Schema) _
                       .Where(DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1) _
                       .And(DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(_AnoLectivo) _
                       .ExecuteSingle(Of DALIDENT.AnoLectivo)()
            If ano Is Nothing Then Return New List(Of Date)
            Return ListarDatasLectivasCommon(ano.P1DataInicio, ano.P1DataFim, ano.P2DataInicio, ano.P2DataFim, ano.P3DataInicio, ano.P3DataFim)
        End Function

        Protected Friend Function ListarDatasLectivasCommon(inicio1 As Date, fim1 As Date, inicio2 As Date, fim2 As Date, inicio3 As Date, fim3 As Date) As List(Of Date)
            Return DiasUteis({Tuple.Create(inicio1, fim1), Tuple.Create(inicio2, fim2), Tuple.Create(inicio3, fim3)}, Feriados())
        End Function

        ''' <summary>
        ''' The working days of the periods of a class's organisation (semesters); a period with no end adds none.
        ''' </summary>
        Protected Friend Function ListarDatasLectivasCommon(periodos As IEnumerable(Of OrganizacaoPeriodo)) As List(Of Date)
            Return DiasUteis(periodos.Where(Function(p) p.TemDataFim).Select(Function(p) Tuple.Create(p.Inicio, p.Fim)), Feriados())
        End Function

        Private Function Feriados() As Dictionary(Of DateTime, String)
            If _Feriados Is Nothing Then _Feriados = GLOBAL_.FeriadosService.DaFeriadosAnoLetivoGuardadosAsDictionary(_AnoLectivo)
            Return _Feriados
        End Function

        ''' <summary>
        ''' The dates from each start to its end, both included, that are working days (Monday to Friday) and not holidays.
        ''' </summary>
        Friend Shared Function DiasUteis(intervalos As IEnumerable(Of Tuple(Of Date, Date)), feriados As Dictionary(Of DateTime, String)) As List(Of Date)
            Dim datas As New List(Of Date)
            For Each intervalo In intervalos
                Dim dia = intervalo.Item1.Date
                While dia <= intervalo.Item2.Date
                    If dia.IsWorkday(feriados) Then datas.Add(dia)
                    dia = dia.AddDays(1)
                End While
            Next
            Return datas
        End Function

    End Class
End Namespace
