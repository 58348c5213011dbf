' Holds one flat record of per-term grade data: proposal and evaluation grades for three terms,
' their descriptions and positive flags, three year grades, enrolment and subject situation,
' foreign keys and programme flags. The two full constructors take the same 34 positional
' arguments. The second adds a 35th argument that sets Grau. Both run every grade and description
' string through UtilService.TryGetValue with an empty fallback, and assign integers, booleans and
' other strings directly. Properties outside the parameter lists keep their defaults until a
' caller assigns them, and Copy gives a duplicate whose changes do not show in the original.
Imports TalroZo.GLOBAL_
Namespace DALDTOs
Public Class DTOAlunoPropostaAvaliacao

    Public Property NumeroOrdem As Integer
    Public Property Processo As Integer
    Public Property Nome As String
    Public Property Situacao As String
    ''' <summary>
    ''' DataSituacao and DataSituacaoDaMatricula are plain strings, so no date parsing or validation
    ''' happens here and the caller's format is kept as given.
    ''' </summary>
    Public Property DataSituacao As String
    ''' <summary>
    ''' Each term from 1 to 3 has a proposal grade and an evaluation grade kept as strings; both
    ''' full constructors pass these six through TryGetValue, while the parameterless constructor
    ''' leaves them Nothing.
    ''' </summary>
    Public Property NotaProposta1Periodo As String
    Public Property NotaAvaliacao1Periodo As String
    Public Property NotaProposta2Periodo As String
    Public Property NotaAvaliacao2Periodo As String
    Public Property NotaProposta3Periodo As String
    Public Property NotaAvaliacao3Periodo As String
    ''' <summary>
    ''' FK_ integers are copied from the arguments unchecked; with the parameterless constructor
    ''' they stay 0.
    ''' </summary>
    Public Property FK_LinhaMatricula As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property FK_SituacaoDaMatricula As Integer
    Public Property SituacaoDaMatricula As String
    Public Property DataSituacaoDaMatricula As String
    Public Property FK_SituacaoDisciplina As Integer
    Public Property FK_Aluno As Integer
    Public Property Nota10Ano As String
    Public Property Nota11Ano As String
    Public Property Nota12Ano As String
    Public Property NEE As Boolean
    Public Property FK_Disciplina As Integer
    Public Property FK_Ano As Integer
    Public Property PIEF As Boolean
    Public Property CurriculoAlternativo As Boolean
    Public Property CEI As Boolean

    Public Property NotaPropostaDescricao1Periodo As String
    Public Property NotaPropostaDescricao2Periodo As String
    Public Property NotaPropostaDescricao3Periodo As String

    ''' <summary>
    ''' The positive flags are stored as given and nothing here derives them from the grade strings,
    ''' so they can disagree with the NotaProposta values if a caller passes inconsistent data.
    ''' </summary>
    Public Property NotaPropostaPositiva1Periodo As Boolean
    Public Property NotaPropostaPositiva2Periodo As Boolean
    Public Property NotaPropostaPositiva3Periodo As Boolean

    ''' <summary>
    ''' This group and the three below it appear in neither constructor's parameters, so they remain
    ''' Nothing after any constructor until the caller assigns them.
    ''' </summary>
    Public Property Nota1PPropostaFantasia As String
    Public Property Nota2PPropostaFantasia As String
    Public Property Nota3PPropostaFantasia As String

    Public Property Nota1PFantasia As String
    Public Property Nota2PFantasia As String
    Public Property Nota3PFantasia As String

    Public Property NotaCriterio1P As String
    Public Property NotaCriterio2P As String
    Public Property NotaCriterio3P As String

    Public Property NotaCriterio1PRascunho As String
    Public Property NotaCriterio2PRascunho As String
    Public Property NotaCriterio3PRascunho As String

    ''' <summary>
    ''' No constructor sets IdMatricula, so it stays 0 unless assigned; only the 35-argument
    ''' constructor sets Grau, so objects built by the 34-argument one carry Grau 0.
    ''' </summary>
    Public Property IdMatricula As Integer
    Public Property FK_Turma As Integer
    Public Property Grau As Integer

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, but every property is an Integer, Boolean or String,
    ''' so reassigning a property on the copy leaves the original unchanged.
    ''' </summary>
    Public Function Copy() As DTOAlunoPropostaAvaliacao

        Return DirectCast(Me.MemberwiseClone(), DTOAlunoPropostaAvaliacao)

    End Function

    ''' <summary>
    ''' Arguments are positional and many share a type, so swapping two strings or booleans still
    ''' compiles. Keep the order exact: n10, n11 and n12 go to Nota10Ano, Nota11Ano and Nota12Ano,
    ''' and dataSituacaoMatricula sits after the three positive flags, not beside
    ''' situacaoDaMatricula.
    ''' </summary>
    Public Sub New(numeroOrdem As Integer, processo As Integer, nome As String, situacao As String, dataSituacao As String, notaProposta1Periodo As String, notaAvaliacao1Periodo As String, notaProposta2Periodo As String, notaAvaliacao2Periodo As String, notaProposta3Periodo As String, notaAvaliacao3Periodo As String, fkLinhaMatricula As Integer, fkTipoAvaliacao As Integer, fkSituacaoDaMatricula As Integer, situacaoDaMatricula As String, fkSituacaoDisciplina As Integer, fkAluno As Integer, n10 As String, n11 As String, n12 As String, nee As Boolean, fkDisciplina As Integer, fkAno As Integer, pief As Boolean, curriculoalternativo As Boolean, cei As Boolean, notaPropostaDescricao1Periodo As String, notaPropostaDescricao2Periodo As String, notaPropostaDescricao3Periodo As String, notaPropostaPositiva1Periodo As Boolean, notaPropostaPositiva2Periodo As Boolean, notaPropostaPositiva3Periodo As Boolean, dataSituacaoMatricula As String, fkTurma As Integer)
        Me.NumeroOrdem = numeroOrdem
        Me.Processo = processo
        Me.Nome = nome
        Me.Situacao = situacao
        Me.DataSituacao = dataSituacao

        ' A new UtilService is created for each normalised field. Plain strings such as Nome and
        ' Situacao skip this step and keep whatever the caller passed, Nothing included.
        Me.NotaProposta1Periodo = New UtilService().TryGetValue(Of String)(notaProposta1Periodo, "")
        Me.NotaAvaliacao1Periodo = New UtilService().TryGetValue(Of String)(notaAvaliacao1Periodo, "")
        Me.NotaProposta2Periodo = New UtilService().TryGetValue(Of String)(notaProposta2Periodo, "")
        Me.NotaAvaliacao2Periodo = New UtilService().TryGetValue(Of String)(notaAvaliacao2Periodo, "")
        Me.NotaProposta3Periodo = New UtilService().TryGetValue(Of String)(notaProposta3Periodo, "")
        Me.NotaAvaliacao3Periodo = New UtilService().TryGetValue(Of String)(notaAvaliacao3Periodo, "")
        Me.FK_LinhaMatricula = fkLinhaMatricula
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
        Me.SituacaoDaMatricula = situacaoDaMatricula
        Me.FK_SituacaoDisciplina = fkSituacaoDisciplina
        Me.FK_Aluno = fkAluno
        Me.Nota10Ano = New UtilService().TryGetValue(Of String)(n10, "")
        Me.Nota11Ano = New UtilService().TryGetValue(Of String)(n11, "")
        Me.Nota12Ano = New UtilService().TryGetValue(Of String)(n12, "")

        Me.NEE = nee
        Me.FK_Disciplina = fkDisciplina
        Me.FK_Ano = fkAno
        Me.PIEF = pief
        Me.CurriculoAlternativo = curriculoalternativo
        Me.CEI = cei
        Me.NotaPropostaDescricao1Periodo = New UtilService().TryGetValue(Of String)(notaPropostaDescricao1Periodo, "")
        Me.NotaPropostaDescricao2Periodo = New UtilService().TryGetValue(Of String)(notaPropostaDescricao2Periodo, "")
        Me.NotaPropostaDescricao3Periodo = New UtilService().TryGetValue(Of String)(notaPropostaDescricao3Periodo, "")
        Me.NotaPropostaPositiva1Periodo = notaPropostaPositiva1Periodo
        Me.NotaPropostaPositiva2Periodo = notaPropostaPositiva2Periodo
        Me.NotaPropostaPositiva3Periodo = notaPropostaPositiva3Periodo
        Me.DataSituacaoDaMatricula = dataSituacaoMatricula
        Me.FK_Turma = fkTurma

    End Sub

    ''' <summary>
    ''' Runs the same assignments in the same order as the 34-argument constructor, except that the
    ''' last two arguments go to FK_Turma and Grau. A field added to one body must be added to the
    ''' other, or objects will differ by which constructor built them.
    ''' </summary>
    Public Sub New(numeroOrdem As Integer, processo As Integer, nome As String, situacao As String, dataSituacao As String, notaProposta1Periodo As String, notaAvaliacao1Periodo As String, notaProposta2Periodo As String, notaAvaliacao2Periodo As String, notaProposta3Periodo As String, notaAvaliacao3Periodo As String, fkLinhaMatricula As Integer, fkTipoAvaliacao As Integer, fkSituacaoDaMatricula As Integer, situacaoDaMatricula As String, fkSituacaoDisciplina As Integer, fkAluno As Integer, n10 As String, n11 As String, n12 As String, nee As Boolean, fkDisciplina As Integer, fkAno As Integer, pief As Boolean, curriculoalternativo As Boolean, cei As Boolean, notaPropostaDescricao1Periodo As String, notaPropostaDescricao2Periodo As String, notaPropostaDescricao3Periodo As String, notaPropostaPositiva1Periodo As Boolean, notaPropostaPositiva2Periodo As Boolean, notaPropostaPositiva3Periodo As Boolean, dataSituacaoMatricula As String, varFkTurma As Integer, varGrau As Integer)
        Me.NumeroOrdem = numeroOrdem
        Me.Processo = processo
        Me.Nome = nome
        Me.Situacao = situacao
        Me.DataSituacao = dataSituacao

        Me.NotaProposta1Periodo = New UtilService().TryGetValue(Of String)(notaProposta1Periodo, "")
        Me.NotaAvaliacao1Periodo = New UtilService().TryGetValue(Of String)(notaAvaliacao1Periodo, "")
        Me.NotaProposta2Periodo = New UtilService().TryGetValue(Of String)(notaProposta2Periodo, "")
        Me.NotaAvaliacao2Periodo = New UtilService().TryGetValue(Of String)(notaAvaliacao2Periodo, "")
        Me.NotaProposta3Periodo = New UtilService().TryGetValue(Of String)(notaProposta3Periodo, "")
        Me.NotaAvaliacao3Periodo = New UtilService().TryGetValue(Of String)(notaAvaliacao3Periodo, "")
        Me.FK_LinhaMatricula = fkLinhaMatricula
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
        Me.SituacaoDaMatricula = situacaoDaMatricula
        Me.FK_SituacaoDisciplina = fkSituacaoDisciplina
        Me.FK_Aluno = fkAluno
        Me.Nota10Ano = New UtilService().TryGetValue(Of String)(n10, "")
        Me.Nota11Ano = New UtilService().TryGetValue(Of String)(n11, "")
        Me.Nota12Ano = New UtilService().TryGetValue(Of String)(n12, "")

        Me.NEE = nee
        Me.FK_Disciplina = fkDisciplina
        Me.FK_Ano = fkAno
        Me.PIEF = pief
        Me.CurriculoAlternativo = curriculoalternativo
        Me.CEI = cei
        Me.NotaPropostaDescricao1Periodo = New UtilService().TryGetValue(Of String)(notaPropostaDescricao1Periodo, "")
        Me.NotaPropostaDescricao2Periodo = New UtilService().TryGetValue(Of String)(notaPropostaDescricao2Periodo, "")
        Me.NotaPropostaDescricao3Periodo = New UtilService().TryGetValue(Of String)(notaPropostaDescricao3Periodo, "")
        Me.NotaPropostaPositiva1Periodo = notaPropostaPositiva1Periodo
        Me.NotaPropostaPositiva2Periodo = notaPropostaPositiva2Periodo
        Me.NotaPropostaPositiva3Periodo = notaPropostaPositiva3Periodo
        Me.DataSituacaoDaMatricula = dataSituacaoMatricula
        Me.FK_Turma = varFkTurma
        ' Grau is the only field this overload sets beyond the other; for example, varGrau 2 gives
        ' Grau 2, where the 34-argument form leaves it 0.
        Me.Grau = varGrau

    End Sub

    ''' <summary>
    ''' Leaves integers at 0, booleans False and every string Nothing, with no TryGetValue step.
    ''' Callers using object-initializer syntax must fill the grade strings themselves if they need
    ''' non-Nothing values.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
End Namespace
