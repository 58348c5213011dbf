' Loads the assessment instruments and criteria for one class, subject and module when
' constructed, then turns 0–100 grades into display text. The constructor checks whether the
' class's teaching level grades on a 0–20 scale. If not, it takes a level-threshold table from the
' curriculum of the first criterion found. The private formatters read those two fields to choose
' between a 0–20 conversion and a threshold lookup. Nested classes carry a computed grade,
' weighted domain averages and a domain/instrument/evaluation tree that ConstroiTextoRascunho
' flattens to text.
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports MilaLia.Core.Extensions

Namespace Semestres.Criterios


    Public Class PropostasService2
#Region "Variables"

        Dim idTurma As Integer
        Dim idisciplina As Integer
        Dim idTipoDisciplina As Integer
        Dim idGrupoOpcaoDisciplinar As Integer
        Dim anoLetivo As Integer
        ''' <summary>
        ''' Stays False when the class has no teaching level, because the constructor exits before
        ''' setting it.
        ''' </summary>
        Dim notasZeroVinte As Boolean
        ''' <summary>
        ''' Indexed by period number minus one in DaMomentoDoPeriodo.
        ''' </summary>
        Dim datasPeriodos As List(Of OrganizacaoPeriodo)
        Dim idModulo As Integer
        Dim instrumentos As List(Of InstrumentosDeAvaliacao.InstrumentoResultado)
        Dim criterios As List(Of AnosCriteriosAvaliacaoSemestres)
        ''' <summary>
        ''' Remains Nothing when no criteria are found or the class has no teaching level; the
        ''' formatters then skip the level lookup.
        ''' </summary>
        Dim config As TalroZo.CriteriosDeAvaliacao.Models.CorrespondenciaNiveisBasico

#End Region


#Region "Construtor"
        ''' <summary>
        ''' Fetches instruments for the given shift offers, as opposed to the other constructor,
        ''' which builds them from supplied markings.
        ''' </summary>
        Sub New(ByVal idTurma As Integer, ByVal idDisciplina As Integer, ByVal idModulo As Integer, ByVal idTipodisciplina As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal anoLetivo As Integer, idsOfertaTurno As IEnumerable(Of Integer), ByVal dataPeriodos As List(Of OrganizacaoPeriodo), ByVal idOrganizacao As Integer)
            datasPeriodos = dataPeriodos
            Me.idTurma = idTurma
            Me.idisciplina = idDisciplina
            Me.idTipoDisciplina = idTipoDisciplina
            Me.idGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
            Me.anoLetivo = anoLetivo
            Me.idModulo = idModulo

            instrumentos = InstrumentosDeAvaliacao.InstrumentosResultados(idTurma, idDisciplina, idModulo, idGrupoOpcaoDisciplinar, idTipodisciplina, idsOfertaTurno, anoLetivo, AppItem.Alunos)

            criterios = Service.GetCriteriosDaTurmaDisciplina(idTurma, idDisciplina, idTipodisciplina, idGrupoOpcaoDisciplinar, anoLetivo, idOrganizacao, idModulo, AppItem.Alunos)
            ' Instruments and criteria are already loaded when this early exit leaves
            ' notasZeroVinte and config at their defaults.
            If ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AppItem.Alunos).Count() = 0 Then
                Exit Sub
            End If
            Dim nivel = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AppItem.Alunos).First()
            notasZeroVinte = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Any(Function(x) x.Codigo = nivel.Codigo)
            If criterios.Count > 0 Then
                ' Only the first criterion's curriculum is used, so criteria are assumed to share
                ' one curriculum.
                config = CriteriosDeAvaliacao.Models.CorrespondenciaNiveisBasico.Get(criterios.FirstOrDefault().IDCurriculo, anoLetivo)
            End If

        End Sub

        ''' <summary>
        ''' Same setup as the other constructor, except that instruments come from the supplied
        ''' markings.
        ''' </summary>
        Sub New(ByVal idTurma As Integer, ByVal idDisciplina As Integer, ByVal idModulo As Integer, ByVal idTipodisciplina As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal anoLetivo As Integer, ByVal dataPeriodos As List(Of OrganizacaoPeriodo), marcacoes As IEnumerable(Of InstrumentosDeAvaliacao.InstrumentoParaAvaliar), ByVal idOrganizacao As Integer)
            datasPeriodos = dataPeriodos
            Me.idTurma = idTurma
            Me.idisciplina = idDisciplina
            Me.idTipoDisciplina = idTipoDisciplina
            Me.idGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
            Me.anoLetivo = anoLetivo
            Me.idModulo = idModulo

            instrumentos = InstrumentosDeAvaliacao.InstrumentosResultados(idTurma, marcacoes, AppItem.Alunos)

            criterios = Service.GetCriteriosDaTurmaDisciplina(idTurma, idDisciplina, idTipodisciplina, idGrupoOpcaoDisciplinar, anoLetivo, idOrganizacao, idModulo, AppItem.Alunos)
            If ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AppItem.Alunos).Count() = 0 Then
                Exit Sub
            End If
            Dim nivel = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AppItem.Alunos).First()
            notasZeroVinte = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Any(Function(x) x.Codigo = nivel.Codigo)
            If criterios.Count > 0 Then
                config = CriteriosDeAvaliacao.Models.CorrespondenciaNiveisBasico.Get(criterios.FirstOrDefault().IDCurriculo, anoLetivo)
            End If

        End Sub

#End Region

#Region "Metodos publicos"

        ''' <summary>
        ''' Writes each domain on its own line, its instruments indented three spaces and their
        ''' evaluations seven, each line ending in CRLF; an empty list yields "".
        ''' </summary>
        Private Function ConstroiTextoRascunho(ByVal rascunho As List(Of RascunhoCriterios)) As String
            Dim txtone As String = ""

            For Each RcAv As RascunhoCriterios In rascunho
                txtone = txtone & RcAv.Dominio & vbCrLf
                For Each instru In RcAv.instrumentos
                    txtone = txtone & "   " & instru.instrumento & vbCrLf
                    For Each av As RascunhoCriterios.Instrumento.Avaliacao In instru.avaliacoes
                        txtone = txtone & "       " & av.avaliacao & vbCrLf
                    Next
                Next

            Next

            Return txtone

        End Function


#End Region

#Region "Metodos Privados"


        Private Function DaMomentoDoPeriodo(periodo As Integer) As OrganizacaoPeriodo
            ' Periods are 1-based: period 1 reads item 0, and a number outside the list throws
            ' ArgumentOutOfRangeException.
            Return datasPeriodos.Item(periodo - 1)
        End Function

        Private Function FazEquivalenciaDeNotas2(ByVal notaNaBaseCem As Decimal) As String
            Dim nota As String = ""
            If notasZeroVinte Then
                'Converter para base 20
                Dim notaBase20 = ConversorBaseCem(notaNaBaseCem, 20)
                ' Caps only the rounded figure: 105 becomes 21 in base 20, giving "21.00(20)",
                ' while 87.5 gives "17.50(18)" because midpoints round away from zero.
                Dim notaInteira = If(notaBase20 >= 20, 20, notaBase20)
                Return notaBase20.ToString("0.00") & "(" & CType(Math.Round(notaInteira, 0, MidpointRounding.AwayFromZero), String) & ")"
            End If
            Dim equivalencia As String = ""
            ' Rounding to five places first lets a value such as 69.9999999 reach a threshold of
            ' 70.
            Dim notaNaBaseCem5casas = Math.Round(notaNaBaseCem, 5)
            ' A zero sum (no config, or all thresholds null or zero) means no level text is
            ' appended.
            Dim inicios As Double = If(config Is Nothing, 0.0, config.Niveis.Where(Function(x) Not x.Inicio Is Nothing).Sum(Function(x) CType(x.Inicio, Double)))
            If inicios <> 0 Then
                ' Thresholds are tried from highest to lowest, so the first one not above the
                ' grade wins; with starts 0, 50 and 70, a grade of 72.3 picks the 70 level. A null
                ' start compares as Nothing and never matches.
                For Each vc In config.Niveis.OrderByDescending(Function(x) x.Inicio)
                    If vc.Inicio <= Convert.ToDouble(notaNaBaseCem5casas) Then
                        equivalencia = vc.Nivel.ToString()
                        Exit For
                    End If
                Next
            End If

            ' The numeric part is kept even when no level matches, e.g. "72.30" alone.
            nota = notaNaBaseCem.ToString("0.00")
            If equivalencia <> "" Then
                nota &= " (" & equivalencia & ")"
            End If

            Return nota
        End Function

        Private Function FazEquivalenciaDeNotas2Raw(ByVal notaNaBaseCem As Decimal) As String
            Dim nota As String = ""
            If notasZeroVinte Then
                'Converter para base 20
                Dim notaBase20 = ConversorBaseCem(notaNaBaseCem, 20)
                ' G17 gives the unrounded value, so 87.5 becomes "17.5" rather than a padded or
                ' rounded form.
                Return notaBase20.ToString("G17")
            End If
            Return notaNaBaseCem.ToString("G17")
        End Function
        ''' <summary>
        ''' Unlike FazEquivalenciaDeNotas2, this returns only the integer 0–20 grade or the level
        ''' name, and "" when no config or no threshold matches.
        ''' </summary>
        Private Function FazEquivalenciaDeNotas(ByVal notaNaBaseCem As Decimal) As String
            Dim nota As String = ""
            If notasZeroVinte Then
                'Converter para base 20
                Dim notaBase20 = ConversorBaseCem(notaNaBaseCem, 20)
                Dim notaInteira = Math.Round(notaBase20, 0, MidpointRounding.AwayFromZero)
                ' Clamps after rounding, so 101 gives 20.2, which rounds to 20, while 105 gives 21
                ' and returns "20".
                Return If(notaInteira > 20, "20", notaInteira.ToString())
            End If
            Dim equivalencia As String = ""
            Dim inicios As Double
            If config Is Nothing Then
                Return ""
            End If
            Dim notaNaBaseCem5casas = Math.Round(notaNaBaseCem, 5)
            inicios = config.Niveis.Where(Function(x) Not x.Inicio Is Nothing).Sum(Function(x) CType(x.Inicio, Double))
            If inicios <> 0 Then
                For Each vc In config.Niveis.OrderByDescending(Function(x) x.Inicio)
                    If vc.Inicio <= Convert.ToDouble(notaNaBaseCem5casas) Then
                        Return vc.Nivel.ToString()
                    End If
                Next
            End If

            Return ""
        End Function

        'precisar dividir um valor numa base de cem para outra base
        Private Function ConversorBaseCem(ByVal valorConverter As Decimal, ByVal baseConverter As Decimal) As Decimal
            ' For example 75 in base 100 to base 20 gives 20 × 75 / 100 = 15; multiplying before
            ' dividing keeps Decimal precision.
            Return (baseConverter * valorConverter) / 100
        End Function


#End Region
        Public Class CalculoDeNota
            Public Property NotaRaw As String
            Public Property Nota As String
            Public Property Rascunho As String

            ''' <summary>
            ''' NotaRaw is left Nothing, while Nota and Rascunho are set to empty strings.
            ''' </summary>
            Public Shared Function Vazio() As CalculoDeNota
                Dim resultado As New CalculoDeNota
                resultado.Nota = ""
                resultado.Rascunho = ""
                Return resultado
            End Function
        End Class

        Private Class NotasDominio
            Public Property IDDominio As Integer
            Public Property Peso As Decimal
            Public Property MediaInstrumentos As Decimal

            Public Function ValueToSum() As Decimal
                ' Peso is a percentage, so an average of 80 with weight 25 contributes 20 to the
                ' total.
                Return (MediaInstrumentos * (Me.Peso / 100D))
            End Function
        End Class
        Public Class RascunhoCriterios
            Public Property Dominio As String
            ''' <summary>
            ''' Lists are created on construction, so items can be added without a null check.
            ''' </summary>
            Public Property instrumentos As New List(Of Instrumento)
            Public Class Instrumento
                Public Property instrumento As String
                Public Property avaliacoes As New List(Of Avaliacao)
                Public Class Avaliacao
                    Public Property avaliacao As String
                End Class
            End Class
        End Class
    End Class
End Namespace
