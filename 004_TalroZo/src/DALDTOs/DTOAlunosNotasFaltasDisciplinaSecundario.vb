' Holds one student's row for a secondary-level subject: enrolment keys, grade text and linked
' item for each of three periods, justified and unjustified absences per period, exam and final
' results, and enrolment status. Every value comes in through the single constructor. The only
' derived values are the three read-only flags, which report whether each period's grade text is
' non-empty. Nothing here computes or checks grades or absences, so values keep whatever form the
' caller produced.
Namespace DALDTOs
Public Class DTOAlunosNotasFaltasDisciplinaSecundario

#Region "Variaveis"
    Public Property Ordem As Integer
    Public Property Processo As Integer
    Public Property Aluno As String
    Public Property FK_SituacaoDaMatricula As Integer
    Public Property DescricaoSituacao As String
    Public Property Situacao As String
    Public Property Data As Date
    Public Property PK_Aluno As Integer
    Public Property PK_Matricula As Integer
    Public Property Externo As Boolean
    Public Property Nota1P_Descricao As String
    Public Property FK_Alinea1P As Integer
    Public Property Alinea1P_Descricao As String
    Public Property Nota2P_Descricao As String
    Public Property FK_Alinea2P As Integer
    Public Property Alinea2P_Descricao As String
    Public Property Nota3P_Descricao As String
    Public Property FK_Alinea3P As Integer
    Public Property Alinea3P_Descricao As String
    ''' <summary>
    ''' The exam grade is kept as text, unlike Exame1F and Exame2F which are integers, so arithmetic
    ''' on it needs a conversion first.
    ''' </summary>
    Public Property NotaExame As String
    ''' <summary>
    ''' Stored as given; it is not derived from Nota3P_Descricao or any other field in this class.
    ''' </summary>
    Public Property NotaPositiva3P As Boolean
    Public Property CIF As Integer
    Public Property Exame1F As Integer
    Public Property Exame2F As Integer
    Public Property NotaFinal As String
    Public Property FaltasJust1Periodo As Integer
    Public Property FaltasInj1Periodo As Integer
    Public Property FaltasInj2Periodo As Integer
    Public Property FaltasJust2Periodo As Integer
    Public Property FaltasInj3Periodo As Integer
    Public Property FaltasJust3Periodo As Integer
    Public Property NotaExameFaseDois As String
#End Region

#Region "Propriedades"
    ''' <summary>
    ''' Computed on each read from Nota1P_Descricao. VB string inequality treats Nothing as an empty
    ''' string, so both Nothing and "" give False, while "12" gives True. Nota2P and Nota3P apply
    ''' the same rule to their own descriptions.
    ''' </summary>
    Public ReadOnly Property Nota1P As Boolean
        Get
            Return Nota1P_Descricao <> ""
        End Get
    End Property
    Public ReadOnly Property Nota2P As Boolean
        Get
            Return Nota2P_Descricao <> ""
        End Get
    End Property
    Public ReadOnly Property Nota3P As Boolean
        Get
            Return Nota3P_Descricao <> ""
        End Get
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Many parameters share a type, so swapped arguments still compile. Each period takes its
    ''' grade text, then item key, item text, justified absences and finally unjustified absences,
    ''' and pkAluno comes before pkMatricula. The argument order does not follow the property order;
    ''' for example, notaExameFaseDois comes last.
    ''' </summary>
    Public Sub New(pkAluno As Integer,
                   pkMatricula As Integer,
                   ordem As Integer,
                   processo As Integer,
                   aluno As String,
                   data As Date,
                   nota1PDescricao As String, fkAlinea1P As Integer, alinea1PDescricao As String, faltasJustif1P As Integer, faltasInjust1P As Integer,
                   nota2PDescricao As String, fkAlinea2P As Integer, alinea2PDescricao As String, faltasJustif2P As Integer, faltasInjust2P As Integer,
                   nota3PDescricao As String, fkAlinea3P As Integer, alinea3PDescricao As String, faltasJustif3P As Integer, faltasInjust3P As Integer,
                   notaExame As String,
                   fkSituacaoMatricula As Integer, descricaoSituacao As String, situacao As String, notapositiva3p As Boolean,
                   valorCIF As Integer, exame1Fase As Integer, exame2Fase As Integer, valorNotaFinal As String, externo As Boolean,
                   notaExameFaseDois As String)
        Me.Ordem = ordem
        Me.Processo = processo
        Me.Aluno = aluno
        Me.FK_SituacaoDaMatricula = fkSituacaoMatricula
        Me.DescricaoSituacao = descricaoSituacao
        Me.Situacao = situacao
        Me.Data = data
        Me.PK_Aluno = pkAluno
        Me.PK_Matricula = pkMatricula
        Me.Nota1P_Descricao = nota1PDescricao
        Me.FK_Alinea1P = fkAlinea1P
        Me.Alinea1P_Descricao = alinea1PDescricao
        Me.Nota2P_Descricao = nota2PDescricao
        Me.FK_Alinea2P = fkAlinea2P
        Me.Alinea2P_Descricao = alinea2PDescricao
        Me.Nota3P_Descricao = nota3PDescricao
        Me.FK_Alinea3P = fkAlinea3P
        Me.Alinea3P_Descricao = alinea3PDescricao
        Me.NotaExame = notaExame
        Me.NotaPositiva3P = notapositiva3p
        Me.NotaExameFaseDois = notaExameFaseDois
        Me.CIF = valorCIF
        Me.Exame1F = exame1Fase
        Me.Exame2F = exame2Fase
        Me.NotaFinal = valorNotaFinal
        Me.Externo = externo
        ' Absence counts are stored unchanged; nothing here adds them up or compares justified
        ' with unjustified.
        Me.FaltasInj1Periodo = faltasInjust1P
        Me.FaltasJust1Periodo = faltasJustif1P
        Me.FaltasInj2Periodo = faltasInjust2P
        Me.FaltasJust2Periodo = faltasJustif2P
        Me.FaltasInj3Periodo = faltasInjust3P
        Me.FaltasJust3Periodo = faltasJustif3P
    End Sub
#End Region

End Class
End Namespace
