Imports TalroZo.EnsinoBasico

Namespace DALDTOs
    ''' <summary>
    ''' One row per subject in a student's enrolment, carrying the grade, note and absences for each
    ''' of the three terms, the exam results and the enrolment status. FK_Nota1P/2P/3P and
    ''' Fantasia1P/2P/3P are not among the constructor's parameters, so they keep their defaults (0
    ''' and Nothing) until assigned.
    ''' </summary>
    Public Class DTODisciplinaNotasFaltasAluno

        ''' <summary>
        ''' PK da EbAdicaoCurriculoAluno, devolvida quando a disciplina nao é obrigatória do Curso
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' Adição: A adição é uma disciplina exterior ao curso NÃO OBRIGATÓRIA para o currículo
        ''' </remarks>
        Public Property PK_AdicaoCurriculoAluno As Integer

        ''' <summary>
        ''' PK da disciplina existente na EbMatriculas
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' Disciplina:
        ''' A disciplina é uma disciplina OBRIGATÓRIA do CURSO/CURRÍCULO
        ''' </remarks>
        Public Property FK_Disciplina As Integer

        ''' <summary>
        ''' Key of the enrolment line this row was read from. The row for each subject is identified
        ''' by this key, not by FK_Disciplina.
        ''' </summary>
        Public Property PK_LinhaMatricula As Integer

        Public Property Disciplina As String

        Public Property Turno As Integer

        ''' <summary>
        ''' PK da nota da disciplina no 1º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Nota1P As Integer

        ''' <summary>
        ''' Abreviatura da nota da disciplina no 1º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Nota1P_Abreviatura As String

        ''' <summary>
        ''' Descrição da nota da disciplina do 1º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Nota1P_Descricao As String

        ''' <summary>
        ''' PK da alínea da disciplina do 1º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Alinea1P As Integer

        ''' <summary>
        ''' Abreviatura da alínea da disciplina do 1º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Alinea1P_Abreviatura As String

        ''' <summary>
        ''' Descrição da alínea da disciplina do 1º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Alinea1P_Descricao As String

        ''' <summary>
        ''' Unjustified absences for the 1st term. The constructor takes these as faltasInjust1P,
        ''' which comes after faltasJustif1P in its parameter list.
        ''' </summary>
        Public Property FaltasInj1Periodo As Integer

        Public Property FaltasJust1Periodo As Integer

        ''' <summary>
        ''' PK da Nota da disciplina do 2º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Nota2P As Integer

        ''' <summary>
        ''' Abreviatura da nota da disciplina do 2º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Nota2P_Abreviatura As String

        ''' <summary>
        ''' Descrição da nota da disciplina do 2º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Nota2P_Descricao As String

        ''' <summary>
        ''' PK da alínea da disciplina do 2º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Alinea2P As Integer

        ''' <summary>
        ''' Abreviataura da alínea da disciplina do 2º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Alinea2P_Abreviatura As String

        ''' <summary>
        ''' Descrição da alínea da disciplina do 2º Período
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Alinea2P_Descricao As String

        Public Property FaltasInj2Periodo As Integer

        Public Property FaltasJust2Periodo As Integer
        ''' <summary>
        ''' The constructor does not set this (the same holds for FK_Nota1P and FK_Nota2P), so it
        ''' stays 0 unless assigned afterwards.
        ''' </summary>
        Public Property FK_Nota3P As Integer
        Public Property Nota3P_Abreviatura As String
        Public Property Nota3P_Descricao As String
        Public Property FK_Alinea3P As Integer
        Public Property Alinea3P_Abreviatura As String
        Public Property Alinea3P_Descricao As String
        Public Property FaltasInj3Periodo As Integer
        Public Property FaltasJust3Periodo As Integer

        ''' <summary>
        ''' Nota da disciplina do Exame
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NotaExame As String

        ''' <summary>
        ''' Valor boleano que indica se o ALUNO transita de ANO ou não na DISCIPLINA.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TransitaDeAno As Boolean

        ''' <summary>
        ''' Fk que indica a SITUAÇÃO da MATRÍCULA na disciplina do aluno.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_SituacaoDaMatricula As Integer


        ''' <summary>
        ''' Text that goes with FK_SituacaoDaMatricula. Both arrive together through the
        ''' constructor.
        ''' </summary>
        Public Property DescricaoSituacaoDaMatricula As String

        ''' <summary>
        ''' Kept as text like NotaExame, so an empty or Nothing value means no second-phase result
        ''' was given.
        ''' </summary>
        Public Property NotaExameFaseDois As String

        ''' <summary>
        ''' PK da Tabela EBGRUPOSOPCAODISCIPLINAR a qual a Matricula pertence, NULL (ou seja, 0) se disciplina obrigatoria.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_GrupoOpcaoDisciplinar As Integer

        ''' <summary>
        ''' True exactly when PK_AdicaoCurriculoAluno is not 0. A value of 0 marks a subject that
        ''' comes from the course itself.
        ''' </summary>
        Public ReadOnly Property DisciplinaExtraCurricular As Boolean
            Get
                If Me.PK_AdicaoCurriculoAluno = 0 Then
                    Return False
                Else
                    Return Me.PK_AdicaoCurriculoAluno <> 0
                End If
            End Get
        End Property

        ''' <summary>
        ''' In Visual Basic, Nothing compares equal to "", so a missing abbreviation and an empty
        ''' one both give False.
        ''' </summary>
        Public ReadOnly Property Nota1P As Boolean
            Get
                Return Nota1P_Abreviatura <> ""
            End Get
        End Property

        Public ReadOnly Property Nota2P As Boolean
            Get
                Return Nota2P_Abreviatura <> ""
            End Get
        End Property

        Public ReadOnly Property Nota3P As Boolean
            Get
                Return Nota3P_Abreviatura <> ""
            End Get
        End Property

        ''' <summary>
        ''' Declaring this constructor removes the implicit parameterless one, so every instance is
        ''' built here. Callers pass the arguments by position. In every term the justified absences
        ''' come before the unjustified ones, which is the reverse of the order the properties are
        ''' declared in. Swapping two same-typed arguments compiles without error and silently
        ''' exchanges the counts.
        ''' </summary>
        Public Sub New(ByVal pkAdicaoCurriculoAluno As Integer,
                       ByVal fkDisciplina As Integer,
                       ByVal pkLinhaMatricula As Integer,
                       ByVal nomeDisciplina As String,
                       ByVal turno As Integer,
                       ByVal nota1PAbreviatura As String,
                       ByVal nota1PDescricao As String,
                       ByVal fkAlinea1P As Integer,
                       ByVal alinea1PAbreviatura As String,
                       ByVal alinea1PDescricao As String,
                       ByVal faltasJustif1P As Integer,
                       ByVal faltasInjust1P As Integer,
                       ByVal nota2PAbreviatura As String,
                       ByVal nota2PDescricao As String,
                       ByVal fkAlinea2P As Integer,
                       ByVal alinea2PAbreviatura As String,
                       ByVal alinea2PDescricao As String,
                       ByVal faltasJustif2P As Integer,
                       ByVal faltasInjust2P As Integer,
                       ByVal nota3PAbreviatura As String,
                       ByVal nota3PDescricao As String,
                       ByVal fkAlinea3P As Integer,
                       ByVal alinea3PAbreviatura As String,
                       ByVal alinea3PDescricao As String,
                       ByVal faltasJustif3P As Integer,
                       ByVal faltasInjust3P As Integer,
                       ByVal notaExame As String,
                       ByVal transitaAno As Boolean,
                       ByVal fkSituacaoMatricula As Integer,
                       ByVal descricaoSituacaoDaMatricula As String,
                       ByVal notapositiva1p As Boolean,
                       ByVal notapositiva2p As Boolean,
                       ByVal notapositiva3p As Boolean,
                       ByVal externo As Boolean,
                       ByVal notaExameFaseDois As String,
                       ByVal fkGrupoOpcaoDisciplinar As Integer)

            Me.PK_AdicaoCurriculoAluno = pkAdicaoCurriculoAluno
            Me.FK_Disciplina = fkDisciplina
            Me.PK_LinhaMatricula = pkLinhaMatricula
            Me.Disciplina = nomeDisciplina
            Me.Turno = turno
            Me.Nota1P_Abreviatura = nota1PAbreviatura
            Me.Nota1P_Descricao = nota1PDescricao
            Me.FK_Alinea1P = fkAlinea1P
            Me.Alinea1P_Abreviatura = alinea1PAbreviatura
            Me.Alinea1P_Descricao = alinea1PDescricao
            Me.FaltasJust1Periodo = faltasJustif1P
            Me.FaltasInj1Periodo = faltasInjust1P
            Me.Nota2P_Abreviatura = nota2PAbreviatura
            Me.Nota2P_Descricao = nota2PDescricao
            Me.FK_Alinea2P = fkAlinea2P
            Me.Alinea2P_Abreviatura = alinea2PAbreviatura
            Me.Alinea2P_Descricao = alinea2PDescricao
            Me.FaltasInj2Periodo = faltasInjust2P
            Me.FaltasJust2Periodo = faltasJustif2P
            Me.Nota3P_Abreviatura = nota3PAbreviatura
            Me.Nota3P_Descricao = nota3PDescricao
            Me.FK_Alinea3P = fkAlinea3P
            Me.Alinea3P_Abreviatura = alinea3PAbreviatura
            Me.Alinea3P_Descricao = alinea3PDescricao
            Me.FaltasInj3Periodo = faltasInjust3P
            Me.FaltasJust3Periodo = faltasJustif3P
            Me.NotaExame = notaExame
            Me.TransitaDeAno = transitaAno
            Me.FK_SituacaoDaMatricula = fkSituacaoMatricula
            Me.DescricaoSituacaoDaMatricula = descricaoSituacaoDaMatricula
            ' These flags are taken as given by the caller. Nothing here derives them from the
            ' grade abbreviations.
            Me.NotaPositiva1P = notapositiva1p
            Me.NotaPositiva2P = notapositiva2p
            Me.NotaPositiva3P = notapositiva3p
            ' Stored independently of DisciplinaExtraCurricular, which depends only on
            ' PK_AdicaoCurriculoAluno. The two can disagree.
            Me.Externo = externo
            Me.NotaExameFaseDois = notaExameFaseDois
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        End Sub

        Public Property NotaPositiva1P As Boolean
        Public Property NotaPositiva2P As Boolean
        Public Property NotaPositiva3P As Boolean
        Public Property Externo As Boolean
        ''' <summary>
        ''' Not set by the constructor. These stay Nothing until assigned.
        ''' </summary>
        Public Property Fantasia1P As String
        Public Property Fantasia2P As String
        Public Property Fantasia3P As String

    End Class


End Namespace
