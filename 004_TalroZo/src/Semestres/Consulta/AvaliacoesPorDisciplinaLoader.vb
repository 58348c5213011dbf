' Declares the loader's result types. Classificacao is the row returned per discipline, with
' period, trimester, semester, exam, final and CIF texts plus an optional module list.
' AvaliacaoPorDisciplina is the row built from grade queries, which the regular path copies into
' Classificacao. Grades are held as strings so markers such as '--' or alinea descriptions fit in
' the same fields.
#Region " Imports "

Imports MilaLia.Core.Extensions.Data
Imports TalroZo.Semestres.Alunos

#End Region

Namespace Semestres.Consulta
	''' <summary>
	''' Carregador de avalaiações por disciplina
	''' </summary>
	''' <remarks></remarks>
	Partial Public Class AvaliacoesPorDisciplinaLoader

        ''' <summary>
        ''' Filled by LoadFromRegular and LoadFromProfissional. The professional and vocational
        ''' routes set only Disciplina, NF, NotasPorModulo and, for professional, IDDisciplina.
        ''' </summary>
        Public Class Classificacao
            Public Property Disciplina As String
            Public Property Situacao As String
            Public Property IDDisciplina As Integer
            Public Property IDGrupoOpcaoDisciplinar As Integer

            ' Nota do primeiro, segundo e terceiro trimestre/semestre
            Public Property P1 As String

            Public Property P2 As String
            Public Property P3 As String
            Public Property P1Positiva As Boolean
            Public Property P2Positiva As Boolean
            Public Property P3Positiva As Boolean
            ''' <summary>
            ''' Trimester and semester texts are filled only on the regular non-vocational route,
            ''' from the same slot texts as the periods.
            ''' </summary>
            Public Property T1 As String
            Public Property T2 As String
            Public Property T3 As String
            Public Property T4 As String
            Public Property T1Positiva As Boolean
            Public Property T2Positiva As Boolean
            Public Property T3Positiva As Boolean
            Public Property T4Positiva As Boolean
            Public Property S1 As String
            Public Property S2 As String
            Public Property S1Positiva As Boolean
            Public Property S2Positiva As Boolean

            ' Nota do exame final
            Public Property Ex1 As String

            Public Property Ex2 As String

            ' Nota final
            Public Property NF As String

            ' Nota CIF
            Public Property CIF As String

            ''' <summary>
            ''' Stays Nothing unless set; the regular route copies it from
            ''' AvaliacaoPorDisciplina.CalulaExamesSecundario.
            ''' </summary>
            Public Property NotasPorFaseExame As NotasPorFaseExame
            ' Classe para alocar as notas dos módulos
            Public Property NotasPorModulo As New List(Of Modulos)

            ''' <summary>
            ''' One entry per module or vocational period. Data is 1 January 1900 when there is no
            ''' grade date, and only the professional route sets Avaliado and NotaEquivalencia.
            ''' </summary>
            Public Class Modulos
                Public Property Ano As String
                Public Property Modulo As String
                Public Property Nota As String
                Public Property Data As DateTime
                Public Property NotaEquivalencia As Boolean
                Public Property Avaliado As Boolean

                ''' <summary>
                ''' Text so that '--' can mark a zero percentage. It uses a comma as the decimal
                ''' separator and is set only when the configuration enables evaluation objectives.
                ''' </summary>
                Public Property PercentagemTerminaramModulo As String
            End Class
        End Class

        ''' <summary>
        ''' Intermediate grade row built by LoadFromByIdMatricula, one per discipline grade row of
        ''' each processed class.
        ''' </summary>
        Public Class AvaliacaoPorDisciplina
            ''' <summary>
            ''' Número de processo do aluno
            ''' </summary>
            ''' <remarks></remarks>
            Public Property Processo As Integer

            Public Property anoLectivo As Integer

            Public Property Disciplina As String
            Public Property Situacao As String
            Public Property NotaPrimeiroPeriodo As String
            Public Property NotaSegundoPeriodo As String
            Public Property NotaTerceiroPeriodo As String
            Public Property NotaPrimeiroTrimestre As String
            Public Property NotaSegundoTrimestre As String
            Public Property NotaTerceiroTrimestre As String
            Public Property NotaQuartoTrimestre As String
            Public Property NotaPrimeiroSemestre As String
            Public Property NotaSegundoSemestre As String
            Public Property CIF As String
            Public Property NotaExame1 As String
            Public Property NotaExame2 As String
            Public Property NotaFinal As String

            ''' <summary>
            ''' External exam texts; on the non-level-5 route they are always passed empty.
            ''' </summary>
            Public Property NotaExame1Ext As String
            Public Property NotaExame2Ext As String

            ' NOVAS PROPRIEDADES
            Public Property Positiva1P As Boolean
            Public Property Positiva2P As Boolean
            Public Property Positiva3P As Boolean
            Public Property Positiva1T As Boolean
            Public Property Positiva2T As Boolean
            Public Property Positiva3T As Boolean
            Public Property Positiva4T As Boolean
            Public Property Positiva1S As Boolean
            Public Property Positiva2S As Boolean

            ''' <summary>
            ''' Starts as an empty instance, so readers never see Nothing unless it is replaced; it
            ''' is replaced only when a matching exam row exists.
            ''' </summary>
            Public Property CalulaExamesSecundario As New NotasPorFaseExame

            ''' <summary>
            ''' The parameter order differs from the property order: all nine flags come before the
            ''' trimester and semester texts, which are last, so positional callers must keep that
            ''' order.
            ''' </summary>
            Public Sub New(proc As Integer, anoletivo As Integer, disc As String, situacao As String, n1p As String, n2p As String, n3p As String, cif As String,
                           nexame1 As String, nexame2 As String, nfinal As String, notaExt1 As String, notaExt2 As String, positiva1p As Boolean, positiva2p As Boolean, positiva3p As Boolean,
                           positiva1t As Boolean, positiva2t As Boolean, positiva3t As Boolean, positiva4t As Boolean,
                           positiva1s As Boolean, positiva2s As Boolean, n1t As String, n2t As String, n3t As String, n4t As String, n1s As String, n2s As String)
                Processo = proc
                anoLectivo = anoletivo
                Me.Disciplina = disc
                Me.Situacao = situacao
                Me.NotaPrimeiroPeriodo = n1p
                Me.NotaSegundoPeriodo = n2p
                Me.NotaTerceiroPeriodo = n3p
                Me.NotaPrimeiroTrimestre = n1t
                Me.NotaSegundoTrimestre = n2t
                Me.NotaTerceiroTrimestre = n3t
                Me.NotaQuartoTrimestre = n4t
                Me.NotaPrimeiroSemestre = n1s
                Me.NotaSegundoSemestre = n2s
                Me.CIF = cif
                Me.NotaExame1 = nexame1
                Me.NotaExame2 = nexame2
                Me.NotaFinal = nfinal

                Me.NotaExame1Ext = notaExt1
                Me.NotaExame2Ext = notaExt2

                ' Define as posivita de cada nota
                Me.Positiva1P = positiva1p
                Me.Positiva2P = positiva2p
                Me.Positiva3P = positiva3p
                Me.Positiva1T = positiva1t
                Me.Positiva2T = positiva2t
                Me.Positiva3T = positiva3t
                Me.Positiva4T = positiva4t
                Me.Positiva1S = positiva1s
                Me.Positiva2S = positiva2s

            End Sub

        End Class
    End Class
End Namespace
