''' <summary>
''' Groups plain data records that carry chart values for secondary-school success rates, one nested
''' class per chart shape: by year, by class, by exam, by subject with per-class and whole-year exam
''' figures, and grade distributions for CIF and two exam sets. Each constructor only copies its
''' arguments into properties, so callers must supply averages and percentages already calculated.
''' GraficosExameDisciplina is the one composite record: a list of DadosTurma rows plus a single
''' DadosAno summary. Dictionaries and lists are kept as the caller's instances, not copies, so
''' later changes made by the caller show through.
''' </summary>
Public Class GraficosSecundario
    ' INICIO GRAFICOS ANALISE TAXAS DE SUCESSO DO ENSINO SECUNDARIO

    Public Class GraficosAno
        ''' <summary>
        ''' Holds year-level figures for one subject in one period; it has the same fields as
        ''' GraficosTurma except Turma.
        ''' </summary>
        Public Property Ano As DW.LevelEnum
        Public Property Disciplina As String


        Public Property SiglaDisciplina As String
        Public Property Periodo As DW.PeriodsEnum  'Guarda a que periodo pertence o aluno
        ''' <summary>
        ''' Kept as text rather than a number, unlike GraficosExame.Media, so the caller decides how
        ''' it is formatted.
        ''' </summary>
        Public Property Media As String
        ''' <summary>
        ''' Maps a grade label to its share; the keys are whatever the caller builds, because
        ''' nothing here fills or checks the dictionary.
        ''' </summary>
        Public Property PercentagensNotas As Dictionary(Of String, Double)
        Public Property PercentagemNegativas As Double
        Public Property PercentagemPosisitivas As Double

        ''' <summary>
        ''' The argument order differs from the property order, with periodo after siglaDisciplina,
        ''' so positional calls must follow this signature.
        ''' </summary>
        Public Sub New(ano As DW.LevelEnum, disciplina As String, siglaDisciplina As String, periodo As DW.PeriodsEnum, media As String, percentagensNotas As Dictionary(Of String, Double), percentagemNegativas As Double, percentagemPositivas As Double)
            Me.Ano = ano

            Me.Disciplina = disciplina
            Me.SiglaDisciplina = siglaDisciplina
            Me.Periodo = periodo
            Me.Media = media
            Me.PercentagensNotas = percentagensNotas
            Me.PercentagemNegativas = percentagemNegativas
            Me.PercentagemPosisitivas = percentagemPositivas
        End Sub
    End Class

    Public Class GraficosTurma
        Public Property Ano As DW.LevelEnum
        Public Property Periodo As DW.PeriodsEnum
        Public Property Turma As DW.Entities.Classe
        Public Property Disciplina As String
        Public Property SiglaDisciplina As String
        Public Property Media As String
        Public Property PercentagensNotas As Dictionary(Of String, Double)
        Public Property PercentagemNegativas As Double
        Public Property PercentagemPosisitivas As Double

        ''' <summary>
        ''' Takes both percentages as strings, while GraficosAno takes them as Double, so callers
        ''' holding formatted text use this record.
        ''' </summary>
        Public Sub New(ano As DW.LevelEnum, turma As DW.Entities.Classe, disciplina As String, siglaDisciplina As String, periodo As DW.PeriodsEnum, media As String, percentagensNotas As Dictionary(Of String, Double), percentagemNegativas As String, percentagemPositivas As String)
            Me.Ano = ano
            Me.Turma = turma
            Me.Disciplina = disciplina
            Me.SiglaDisciplina = siglaDisciplina
            Me.Periodo = periodo
            Me.Media = media
            Me.PercentagensNotas = percentagensNotas
            ' CDbl parses with the current culture, so under a comma-decimal culture "45,5"
            ' becomes 45.5; text that is not numeric throws InvalidCastException, and the object
            ' is not built.
            Me.PercentagemNegativas = CDbl(percentagemNegativas)
            Me.PercentagemPosisitivas = CDbl(percentagemPositivas)
        End Sub
    End Class

    Public Class GraficosExame
        Public Property Ano As DW.LevelEnum
        Public Property Disciplina As String
        Public Property SiglaDisciplina As String
        Public Property Turma As DW.Entities.Classe
        Public Property Media As Double
        Public Property Percentagens As Dictionary(Of String, Double)
        Public Property PercentagemPositivas As Double
        Public Property Periodo As DW.PeriodsEnum
        ''' <summary>
        ''' These year-wide exam figures are repeated on every per-class record, so one record
        ''' carries both the class value and the overall value.
        ''' </summary>
        Public Property MediasExameGlobal As Double
        Public Property PercentagemPositivasGlobal As Double

        Public Sub New(ano As DW.LevelEnum, disciplina As String, siglaDisciplina As String, turma As DW.Entities.Classe, periodo As DW.PeriodsEnum, media As Double, percentagens As Dictionary(Of String, Double), percentagemPositivas As Double, mediaExameGlobal As Double, percentagemPositivasGlobal As Double)
            Me.Ano = ano
            Me.Disciplina = disciplina
            Me.Turma = turma
            Me.Periodo = periodo
            Me.Media = media
            Me.Percentagens = percentagens
            Me.MediasExameGlobal = mediaExameGlobal
            Me.PercentagemPositivas = percentagemPositivas

            Me.SiglaDisciplina = siglaDisciplina
            Me.PercentagemPositivasGlobal = percentagemPositivasGlobal
        End Sub
    End Class

    Public Class GraficosExameDisciplina
        Public Property Ano As DW.LevelEnum
        Public Property Disciplina As String
        Public Property SiglaDisciplina As String
        ''' <summary>
        ''' Holds one row per class, in the order the caller built the list.
        ''' </summary>
        Public Property ListaDadosTurma As List(Of DadosTurma)
        ''' <summary>
        ''' A single whole-year summary with the same six figures as each DadosTurma row.
        ''' </summary>
        Public Property DadosDoAno As DadosAno


        Public Sub New(ano As DW.LevelEnum, disciplina As String, siglaDisciplina As String, lTurma As List(Of DadosTurma), lDadosAno As DadosAno)
            Me.Ano = ano
            Me.Disciplina = disciplina
            Me.ListaDadosTurma = lTurma
            Me.SiglaDisciplina = siglaDisciplina
            Me.DadosDoAno = lDadosAno
        End Sub

        Public Class DadosTurma
            Public Property Ano As DW.LevelEnum
            Public Property Turma As DW.Entities.Classe
            Public Property PercentagemPositivasTerceiroPeriodo As Double
            Public Property PercentagemPositivasCIF As Double
            Public Property PercentagemPositivasExame As Double
            Public Property MediaTerceiroPeriodo As Double
            Public Property MediaCIF As Double
            Public Property MediaExame As Double

            ''' <summary>
            ''' The arguments come in two groups: first the three positive rates, then the three
            ''' matching averages, each group ordered third period, CIF, exam.
            ''' </summary>
            Public Sub New(turma As DW.Entities.Classe, percentagemPositivasTerceiroPeriodo As Double, percentagemPositivasCIF As Double, percentagemPositivasExame As Double, mediaTerceiroPeriodo As Double, mediaCIF As Double, mediaExame As Double)
                Me.Ano = Me.Ano
                Me.Turma = turma
                Me.PercentagemPositivasTerceiroPeriodo = percentagemPositivasTerceiroPeriodo
                Me.PercentagemPositivasCIF = percentagemPositivasCIF
                Me.PercentagemPositivasExame = percentagemPositivasExame
                Me.MediaTerceiroPeriodo = mediaTerceiroPeriodo
                Me.MediaCIF = mediaCIF
                Me.MediaExame = mediaExame
            End Sub
        End Class
        Public Class DadosAno
            Public Property PercentagemPositivasTerceiroPeriodo As Double
            Public Property PercentagemPositivasCIF As Double
            Public Property PercentagemPositivasExame As Double
            Public Property MediaTerceiroPeriodo As Double
            Public Property MediaCIF As Double
            Public Property MediaExame As Double

            ''' <summary>
            ''' Uses the same argument order as DadosTurma without the class, so each summary value
            ''' lines up field for field with the row values.
            ''' </summary>
            Public Sub New(percentagemPositivasTerceiroPeriodo As Double, percentagemPositivasCIF As Double, percentagemPositivasExame As Double, mediaTerceiroPeriodo As Double, mediaCIF As Double, mediaExame As Double)
                Me.PercentagemPositivasTerceiroPeriodo = percentagemPositivasTerceiroPeriodo
                Me.PercentagemPositivasCIF = percentagemPositivasCIF
                Me.PercentagemPositivasExame = percentagemPositivasExame
                Me.MediaTerceiroPeriodo = mediaTerceiroPeriodo
                Me.MediaCIF = mediaCIF
                Me.MediaExame = mediaExame
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' A grade-distribution record for one subject and year, with no class or period field.
    ''' </summary>
    Public Class GraficosExameDisciplinaAproveitamento
        Public Property Ano As DW.LevelEnum
        Public Property Disciplina As String
        Public Property PercentagensNotasCif As Dictionary(Of String, Double)
        Public Property PercentagensNotasExame As Dictionary(Of String, Double)
        ''' <summary>
        ''' A second exam distribution kept apart from PercentagensNotasExame; the constructor does
        ''' not check any of the three dictionaries, so any of them may be Nothing.
        ''' </summary>
        Public Property PercentagensNotasExame2 As Dictionary(Of String, Double)

        Public Sub New(ano As DW.LevelEnum, disciplina As String, percentagensNotasCif As Dictionary(Of String, Double), percentagensNotasExame As Dictionary(Of String, Double), percentagensNotasExame2 As Dictionary(Of String, Double))
            Me.Ano = ano
            Me.Disciplina = disciplina
            Me.PercentagensNotasCif = percentagensNotasCif
            Me.PercentagensNotasExame = percentagensNotasExame
            Me.PercentagensNotasExame2 = percentagensNotasExame2
        End Sub
    End Class
End Class
