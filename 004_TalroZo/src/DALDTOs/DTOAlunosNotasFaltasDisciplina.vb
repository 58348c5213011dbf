' Carries one student's enrolment row for a subject. It holds identity and enrolment flags, the
' grade and sub-item code and text for each of three periods, exam grades, and justified and
' unjustified absence counts per period. All values arrive through the single constructor, which
' copies its arguments into public read-write properties without validating or converting them.
' Three read-only flags then report, for each period, whether a grade abbreviation is present.
Namespace DALDTOs
    Public Class DTOAlunosNotasFaltasDisciplina
        Public Property Ordem As Integer
        Public Property Processo As Integer
        Public Property Aluno As String
        Public Property TransitaDeAno As Boolean
        Public Property FK_SituacaoDaMatricula As Integer
        Public Property DescricaoSituacao As String
        Public Property Situacao As String

        ''' <summary>
        ''' Kept as text exactly as passed; no date parsing or format check is done here.
        ''' </summary>
        Public Property Data As String
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer
        Public Property PIEF As Boolean
        Public Property NEE As Boolean
        Public Property Externo As Boolean

        ''' <summary>
        ''' FK_Nota1P, FK_Nota2P, FK_Nota3P and the three Fantasia properties are not set by the
        ''' constructor, so they hold 0 or Nothing unless a caller assigns them afterwards.
        ''' </summary>
        Public Property FK_Nota1P As Integer
        Public Property Nota1P_Abreviatura As String
        Public Property Nota1P_Descricao As String
        Public Property FK_Alinea1P As Integer
        Public Property Alinea1P_Abreviatura As String
        Public Property Alinea1P_Descricao As String
        Public Property NotaPositiva1P As Boolean
        Public Property Nota1PFantasia As String
        Public Property FK_Nota2P As Integer
        Public Property Nota2P_Abreviatura As String
        Public Property Nota2P_Descricao As String
        Public Property FK_Alinea2P As Integer
        Public Property Alinea2P_Abreviatura As String
        Public Property Alinea2P_Descricao As String
        Public Property NotaPositiva2P As Boolean
        Public Property Nota2PFantasia As String
        Public Property FK_Nota3P As Integer
        Public Property Nota3P_Abreviatura As String
        Public Property Nota3P_Descricao As String
        Public Property FK_Alinea3P As Integer
        Public Property Alinea3P_Abreviatura As String
        Public Property Alinea3P_Descricao As String
        ''' <summary>
        ''' Exam grades are plain strings, so they hold whatever text the caller supplies, including
        ''' Nothing.
        ''' </summary>
        Public Property NotaExame As String
        Public Property NotaPositiva3P As Boolean
        Public Property NotaExameFaseDois As String
        Public Property Nota3PFantasia As String
        ''' <summary>
        ''' The constructor takes each period's justified count before its unjustified one, while
        ''' the properties for periods two and three are declared the other way round, so match by
        ''' name rather than by position.
        ''' </summary>
        Public Property FaltasJust1Periodo As Integer
        Public Property FaltasInj1Periodo As Integer
        Public Property FaltasInj2Periodo As Integer
        Public Property FaltasJust2Periodo As Integer
        Public Property FaltasInj3Periodo As Integer
        Public Property FaltasJust3Periodo As Integer

        ''' <summary>
        ''' The constructor leaves this at 0, so it must be assigned separately when it is needed.
        ''' </summary>
        Public Property IdLinhaMatricula As Integer
        ''' <summary>
        ''' Recomputed on each read, so it follows later changes to Nota1P_Abreviatura. VB string
        ''' comparison treats Nothing as equal to a zero-length string, so both give False.
        ''' </summary>
        Public ReadOnly Property Nota1P As Boolean
            Get
                Return (Nota1P_Abreviatura <> "")
            End Get
        End Property
        ''' <summary>
        ''' Same test as Nota1P, applied to the second-period abbreviation.
        ''' </summary>
        Public ReadOnly Property Nota2P As Boolean
            Get
                Return (Nota2P_Abreviatura <> "")
            End Get
        End Property
        ''' <summary>
        ''' Same test as Nota1P, applied to the third-period abbreviation.
        ''' </summary>
        Public ReadOnly Property Nota3P As Boolean
            Get
                Return (Nota3P_Abreviatura <> "")
            End Get
        End Property

        ''' <summary>
        ''' Arguments are positional and do not follow the property order. For example,
        ''' notapositiva1p and notapositiva2p come last, after notaExameFaseDois, while
        ''' notapositiva3p sits after situacao. A caller that swaps two adjacent Boolean or Integer
        ''' arguments still compiles and stores the values in the wrong fields.
        ''' </summary>
        Public Sub New(pkAluno As Integer, pkMatricula As Integer, ordem As Integer, processo As Integer, aluno As String, data As String, nota1PAbreviatura As String, nota1PDescricao As String, fkAlinea1P As Integer, alinea1PAbreviatura As String, alinea1PDescricao As String, faltasJustif1P As Integer, faltasInjust1P As Integer, nota2PAbreviatura As String, nota2PDescricao As String, fkAlinea2P As Integer, alinea2PAbreviatura As String, alinea2PDescricao As String, faltasJustif2P As Integer, faltasInjust2P As Integer, nota3PAbreviatura As String, nota3PDescricao As String, fkAlinea3P As Integer, alinea3PAbreviatura As String, alinea3PDescricao As String, faltasJustif3P As Integer, faltasInjust3P As Integer, notaExame As String, transitaAno As Boolean, fkSituacaoMatricula As Integer, descricaoSituacao As String, situacao As String, notapositiva3p As Boolean, pief As Boolean, nee As Boolean, externo As Boolean, notaExameFaseDois As String, notapositiva1p As Boolean, notapositiva2p As Boolean)
            Me.Ordem = ordem
            Me.Processo = processo
            Me.Aluno = aluno
            Me.TransitaDeAno = transitaAno
            Me.FK_SituacaoDaMatricula = fkSituacaoMatricula
            Me.DescricaoSituacao = descricaoSituacao
            Me.Situacao = situacao
            Me.Data = data
            Me.PK_Aluno = pkAluno
            Me.PK_Matricula = pkMatricula
            Me.PIEF = pief
            Me.NEE = nee
            Me.Externo = externo

            Me.Nota1P_Abreviatura = nota1PAbreviatura
            Me.Nota1P_Descricao = nota1PDescricao
            Me.FK_Alinea1P = fkAlinea1P
            Me.Alinea1P_Abreviatura = alinea1PAbreviatura
            Me.Alinea1P_Descricao = alinea1PDescricao
            Me.NotaPositiva1P = notapositiva1p


            Me.Nota2P_Abreviatura = nota2PAbreviatura
            Me.Nota2P_Descricao = nota2PDescricao
            Me.FK_Alinea2P = fkAlinea2P
            Me.Alinea2P_Abreviatura = alinea2PAbreviatura
            Me.Alinea2P_Descricao = alinea2PDescricao
            Me.NotaPositiva2P = notapositiva2p

            Me.Nota3P_Abreviatura = nota3PAbreviatura
            Me.Nota3P_Descricao = nota3PDescricao
            Me.FK_Alinea3P = fkAlinea3P
            Me.Alinea3P_Abreviatura = alinea3PAbreviatura
            Me.Alinea3P_Descricao = alinea3PDescricao
            Me.NotaExame = notaExame
            Me.NotaPositiva3P = notapositiva3p
            Me.NotaExameFaseDois = notaExameFaseDois

            Me.FaltasInj1Periodo = faltasInjust1P
            Me.FaltasJust1Periodo = faltasJustif1P
            Me.FaltasInj2Periodo = faltasInjust2P
            Me.FaltasJust2Periodo = faltasJustif2P
            Me.FaltasInj3Periodo = faltasInjust3P
            Me.FaltasJust3Periodo = faltasJustif3P
        End Sub
    End Class
End Namespace
