' Prepares data for a vocational completion report. Load reads the first qualification record for
' a student and course and splits its subjects into per-module practical rows or per-subject
' completion summaries, exposed through read-only list properties. GetDescricaoFrequencia
' separately builds an attendance phrase from the class's school year and the enrolment's first
' listed situation. Load must run before the lists and TemAnoFinalConclusao hold anything; the
' lists are never cleared, so a second Load appends to the first.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.EnsinoBasico.Vocacional
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Extensions.Data
Namespace EnsinoBasico.Impressao
    Public Class EB170
        ''' <summary>
        ''' Filled only by Load; the read-only properties return this same list instance, so callers
        ''' see later additions and can also change it.
        ''' </summary>
        Private _SourceModulosConlcuidos As New List(Of ModuloConcluido)
        Private _SourceModulosPraticos As New List(Of ModuloPratico)
        Private _DisciplinaPratica As String = ""

        ''' <summary>
        ''' True when the qualification's AnoLectivoConclusaoTermo is above zero; stays False when
        ''' Load finds no qualification.
        ''' </summary>
        Private _temAnoFinalConclusao As Boolean = False


        Public ReadOnly Property SourceModulosConcluidos As List(Of ModuloConcluido)
            Get
                Return _SourceModulosConlcuidos
            End Get
        End Property

        Public ReadOnly Property SourceModulosPraticos As List(Of ModuloPratico)
            Get
                Return _SourceModulosPraticos
            End Get
        End Property

        Public ReadOnly Property DisciplinaPratica As String
            Get
                Return _DisciplinaPratica
            End Get
        End Property

        Public ReadOnly Property TemAnoFinalConclusao As Boolean
            Get
                Return _temAnoFinalConclusao
            End Get
        End Property

        Public Sub New()

        End Sub

        Public Sub Load(pkAluno As Int32, pkCursoVocacional As Int32)
            Dim UtilSvc As New GLOBAL_.UtilService
            Dim HabilitacoesSvc As New Vocacional.HabilitacaoService
            Dim CurriculosSvc As New CurriculosService
            Dim CursoSvc As New Vocacional.CursoService

            ' Only the first qualification returned is used; with none, Load returns early and
            ' leaves the lists and the flag unchanged.
            Dim hab = HabilitacoesSvc.GetHabilitacao(pkAluno, pkCursoVocacional).FirstOrDefault

            If hab Is Nothing Then Exit Sub

            _temAnoFinalConclusao = hab.AnoLectivoConclusaoTermo > 0
            ' A subject counts as practical when its FK_Disciplina is a key here; only key
            ' membership is checked, the values are never read.
            Dim dicPraticas = CursoSvc.ListarDisciplinasPraticasSimuladasCurso(hab.FK_Curso)

            For Each dis In hab.Disciplinas
                Dim formatoNumerosModulos As String = "{0} ({1})"
                Dim formatoConcluidoDe As String = "{0} de {1}"

                If dicPraticas.ContainsKey(dis.FK_Disciplina) Then
                    For Each mod1 In dis.Modulos
                        ' Each module of a practical subject gets its own row; a numeric grade
                        ' such as 12 becomes "12 (" plus UtilSvc.PorExtenso(12) plus ")", while a
                        ' non-numeric or empty grade becomes an empty string.
                        _SourceModulosPraticos.Add(
                            New ModuloPratico With {
                                .Disciplina = dis.NomeDisciplina,
                                .Modulo = mod1.NomeModulo,
                                .Nota = If(IsNumeric(mod1.NotaModulo), formatoNumerosModulos.FormatWith(mod1.NotaModulo, UtilSvc.PorExtenso(CDbl(mod1.NotaModulo))), ""),
                                .Data = mod1.DataNotaModulo})
                    Next
                Else
                    ' Example: five modules, three with a non-empty NotaModulo, give NumModulos of
                    ' 5 followed by PorExtenso(5) in parentheses, NumModulosTotalDe "3 de 5",
                    ' TotalModulos 5 and TotalModulosConcluidos 3.
                    Dim totalModulos As Integer = dis.Modulos.Count
                    Dim totalModulosComNotas As Integer = dis.Modulos.Where(Function(x) Not x.NotaModulo.NullOrEmpty).Count
                    _SourceModulosConlcuidos.Add(New ModuloConcluido With {
                                                    .Disciplina = dis.NomeDisciplina,
                                                    .NumModulos = formatoNumerosModulos.FormatWith(totalModulos, UtilSvc.PorExtenso(totalModulos)),
                                                    .NumModulosTotalDe = formatoConcluidoDe.FormatWith(totalModulosComNotas, totalModulos),
                                                    .TotalModulos = totalModulos,
                                                    .TotalModulosConcluidos = totalModulosComNotas})
                End If
            Next

        End Sub

        ''' <summary>
        ''' Funcao que devolve a indicacao relativa à frequencia de um aluno.
        ''' Formato: "{concluiu|frequentou até DD-MM-AAAA}"
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="pkMatricula"></param>
        ''' <param name="concluiuNivelEnsino"></param>
        ''' <param name="anoLetivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDescricaoFrequencia(pkTurma As Int32, pkMatricula As Int32, concluiuNivelEnsino As Boolean, anoLetivo As Int32) As String
            ' frequenta survives only when the level is not concluded, the class's year is not
            ' before anoLetivo and the situation is not 2, 3 or 4.
            Dim estado As String = "frequenta"

            If concluiuNivelEnsino Then
                estado = "concluiu"
            Else
                Dim ano As InovarDal.DALIDENT.AnoLectivo = New TurmaService().Get_AnoLectivo(pkTurma)
                If ano.Ano < anoLetivo Then
                    estado = "frequentou"
                End If

                Dim situacoesVM = (New MatriculasNovoLayoutService).DaListaSituacaoDaMatricula(New List(Of Integer) From {pkMatricula})

                ' Only the first situation returned is checked; ids 2, 3 and 4 replace the estado
                ' chosen above, including frequentou, with a dated phrase, and any other id leaves
                ' it as it was.
                If situacoesVM.Any Then
                    With situacoesVM.First
                        Select Case .IdSituacao
                            Case 2 ' Anulada
                                estado = "frequentou até " & .DataSituacao.To_ddmmyyyy_ZeroPadded & " (tendo anulado a matricula nesta data)"
                            Case 3 ' Transferido
                                estado = "frequentou até " & .DataSituacao.To_ddmmyyyy_ZeroPadded & " (tendo sido transferido(a) nesta data)"
                            Case 4 ' Excluído por faltas
                                estado = "frequentou até " & .DataSituacao.To_ddmmyyyy_ZeroPadded & " (tendo sido excluído(a) por faltas nesta data)"
                        End Select
                    End With
                End If
            End If

            Return estado
        End Function

        ''' <summary>
        ''' Summary for a non-practical subject: the two text fields are preformatted for printing,
        ''' and the integers hold the raw counts.
        ''' </summary>
        Public Class ModuloConcluido
            Public Property Disciplina As String
            Public Property NumModulos As String
            Public Property NumModulosTotalDe As String
            Public Property TotalModulos As Int32
            Public Property TotalModulosConcluidos As Int32
        End Class

        Public Class ModuloPratico
            Public Property Disciplina As String
            Public Property Modulo As String
            Public Property Nota As String
            Public Property Data As DateTime?
        End Class

    End Class
End Namespace
