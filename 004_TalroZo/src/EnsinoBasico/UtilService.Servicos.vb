Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' The helpers that reach other services of TalroZo (school years by level, period dates,
    ''' lesson lengths, teachers' photos, ...), kept apart from the other pieces so that those
    ''' stand on their own.
    ''' </summary>
    Partial Public Class UtilService

        ''' <summary>The text of a number with two decimal places and a point (see UtilXml).</summary>
        Public Shared Function ColocaZerosNasCasasDecimais(Valor As String) As String
            Return UtilXml.ColocaZerosNasCasasDecimais(Valor)
        End Function

        Public Shared Function DaDigitoBI(BI As String) As Integer
            Return InfoPessoalDocente.DaDigitoBI(BI)
        End Function

        ''' <summary>The rows that match the filter (DataTable.Select syntax), in a new table of the same columns.</summary>
        Public Shared Function SelectToDT(dt As DataTable, Filtro As String) As DataTable
            Return dt.SelectToDT(Filtro)
        End Function

        Public Shared Function HashAreaParametroCurriculoDisciplina(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.AreaParametroCurriculoDisciplina)
            Return EnsinoSecundario.ProfessorService.HashAreaParametroCurriculoDisciplina(pks.ToList())
        End Function

        ''' <summary>The ids of the school years whose level belongs to Nivel (the groups of TurmaServiceNovoLayout.VerificaNivel).</summary>
        Public Shared Function GetPKsAnosNiveisEscolares(Nivel As NivelEnsino) As List(Of Integer)
            Dim niveis = GetPKsNiveisEnsino(Nivel)
            Return TodosRegistos(Of DALIDENT.NomeAnoEscolar)().Where(Function(x) niveis.Contains(x.Fk_NivelEnsino)).Select(Function(x) x.Pk_NomeAnoEscolar).ToList()
        End Function

        ''' <summary>The same for GLOBAL_'s NivelEnsino, whose members have other numbers: matched by name.</summary>
        Public Shared Function GetPKsAnosNiveisEscolares(Nivel As GLOBAL_.NivelEnsino) As List(Of Integer)
            Return GetPKsAnosNiveisEscolares(CType([Enum].Parse(GetType(NivelEnsino), Nivel.ToString()), NivelEnsino))
        End Function

        ''' <summary>The level ids (of the school years' levels) that belong to Nivel.</summary>
        Public Shared Function GetPKsNiveisEnsino(Nivel As NivelEnsino) As Integer()
            Dim turmas As New TurmaServiceNovoLayout()
            Return TodosRegistos(Of DALIDENT.NomeAnoEscolar)().Select(Function(x) x.Fk_NivelEnsino).Distinct().
                Where(Function(n) turmas.VerificaNivel(n)(Nivel)).OrderBy(Function(n) n).ToArray()
        End Function

        Public Shared Function DaListaAnosCursosCEF() As List(Of Integer)
            Return GetPKsAnosNiveisEscolares(NivelEnsino.CEF)
        End Function

        ''' <summary>
        ''' The regular school years (1st cycle to secondary) by designation ("1" ... "12"); in the
        ''' Azores (not EscolaContinente) also the years of their Oportunidade programmes. The first
        ''' year of a designation is kept.
        ''' </summary>
        Public Shared Function DaDicionarioAnosEscolares(EscolaContinente As Boolean) As Dictionary(Of String, Integer)
            Dim niveis As New List(Of Integer)(GetPKsNiveisEnsino(NivelEnsino.PriCiclo).Concat(GetPKsNiveisEnsino(NivelEnsino.SegCiclo)).Concat(GetPKsNiveisEnsino(NivelEnsino.TerCiclo)).Concat(GetPKsNiveisEnsino(NivelEnsino.Secundario)))
            If Not EscolaContinente Then niveis.AddRange(GetPKsNiveisEnsino(NivelEnsino.Oportunidade))
            Dim anos As New Dictionary(Of String, Integer)
            For Each ano In TodosRegistos(Of DALIDENT.NomeAnoEscolar)().Where(Function(x) niveis.Contains(x.Fk_NivelEnsino)).OrderBy(Function(x) niveis.IndexOf(x.Fk_NivelEnsino)).ThenBy(Function(x) x.OrdemNoNivel)
                Dim designacao As String = Trim(ano.Designacao & "")
                If designacao <> "" AndAlso Not anos.ContainsKey(designacao) Then anos.Add(designacao, ano.Pk_NomeAnoEscolar)
            Next
            Return anos
        End Function

        ''' <summary>
        ''' First and last day of the periods given (AnoLectivoService.DaDataMinimaMaximaPeriodos of
        ''' the enrolment's class); with LimitaPelaMatricula, from the enrolment date and, once the
        ''' enrolment is in a situation that is no longer enrolled, up to that situation's date.
        ''' </summary>
        Public Shared Function DaDatasLimiteMatriculaAluno(PkMatricula As Integer, Periodos As List(Of Integer), AnoLectivo As Integer, LimitaPelaMatricula As Boolean, Intercalares As Boolean) As List(Of Date)
            Dim matricula As New DALENSINOBASICO.Matricula(PkMatricula)
            Dim datas = New AnoLectivoService().DaDataMinimaMaximaPeriodos(Periodos, AnoLectivo, Intercalares, matricula.Fk_Turma)
            If Not LimitaPelaMatricula Then Return datas
            Return LimitaDatas(datas, matricula.DataMatricula, matricula.Fk_SituacaoDaMatricula, matricula.DataSituacaoDaMatricula)
        End Function

        ''' <summary>The same for one subject (and option group) of the enrolment, limited by the situation of its line.</summary>
        Public Shared Function DaDatasLimiteMatriculaAluno(PkMatricula As Integer, PkDisciplina As Integer, Periodos As List(Of Integer), AnoLectivo As Integer, LimitaPelaMatricula As Boolean, PkGrupoOpcaoDisciplinar As Integer, Intercalares As Boolean) As List(Of Date)
            Dim matricula As New DALENSINOBASICO.Matricula(PkMatricula)
            Dim datas = New AnoLectivoService().DaDataMinimaMaximaPeriodos(Periodos, AnoLectivo, Intercalares, matricula.Fk_Turma)
            If Not LimitaPelaMatricula Then Return datas
            Dim linhas As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EnsinoBasico,
                "SELECT TOP 1 LM." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " Situacao, LM." & DALENSINOBASICO.LinhaMatricula.Columns.DataSituacao & " DataSituacao" &
                " FROM " & DALENSINOBASICO.Tables.LinhaMatricula & " LM" &
                " JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " OT ON OT." & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " = LM." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno &
                " JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " OC ON OC." & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " = OT." & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular &
                " JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " MC ON MC." & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = OC." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular &
                " WHERE LM." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @Matricula AND MC." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @Disciplina" &
                " AND ISNULL(MC." & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) = @Grupo",
                MilaLia.Core.SQL.Parameter("@Matricula", PkMatricula), MilaLia.Core.SQL.Parameter("@Disciplina", PkDisciplina), MilaLia.Core.SQL.Parameter("@Grupo", PkGrupoOpcaoDisciplinar))
            If linhas.Rows.Count = 0 Then Return LimitaDatas(datas, matricula.DataMatricula, matricula.Fk_SituacaoDaMatricula, matricula.DataSituacaoDaMatricula)
            Return LimitaDatas(datas, matricula.DataMatricula, CInteger(linhas.Rows(0)("Situacao")), CDateMinha(linhas.Rows(0)("DataSituacao")))
        End Function

        ''' <summary>The lesson times of the class's length that the hours take (see CalculaTempo).</summary>
        Public Shared Function CalculaTempoDaTurma(Horas As Double, PkTurma As Integer) As Double
            Return CalculaTempo(Horas, New TurmaService().DaMinutosCadaTempoLectivo(PkTurma))
        End Function

        ''' <summary>The hours that a number of lesson times of the class take: 3 times of 45 minutes give 2.25.</summary>
        Public Shared Function CalculaHoras(Tempos As Double, PkTurma As Integer) As Double
            Return Tempos * New TurmaService().DaMinutosCadaTempoLectivo(PkTurma) / 60
        End Function

        ''' <summary>
        ''' The absences allowed in a CEF subject: 10% of its total hours (rounded down). With a class
        ''' and not CalculaPelasHoras, in the class's lesson times instead of hours.
        ''' </summary>
        Public Shared Function DaNumeroMaximoFaltas_CEF(PkMatrizCurricular As Integer, Optional PkTurma As Integer = 0, Optional CalculaPelasHoras As Boolean = True) As Integer
            Dim horas As Double = Math.Floor(New DALENSINOBASICO.MatrizCurricular(PkMatrizCurricular).CargaHorariaTotal * 0.1)
            If CalculaPelasHoras OrElse PkTurma = 0 Then Return CInt(horas)
            Return CInt(Math.Floor(horas * 60 / Math.Max(1, New TurmaService().DaMinutosCadaTempoLectivo(PkTurma))))
        End Function
        Public Shared Function GetFotoPessoal(PkPessoal As Integer) As Byte()
            Return New Pessoal.ImagensService().GetFotoPessoal(PkPessoal)
        End Function

    End Class
End Namespace
