Namespace DALDTOs
    ''' <summary>
    ''' One student's record of the basic-education exam export (ENEB/PFEB, and the provas de
    ''' aferição): the text fields come already padded to their widths, in the order ENEB.ExportAlunos
    ''' builds them.
    ''' </summary>
    Public Class DTOExportacaoAlunoENEB
        Public Property BI As Boolean
        Public Property NIF As Boolean
        ''' <summary>The number is the school year's internal exam code (NumeroInternoENE).</summary>
        Public Property NovaAtribuicao As Boolean
        Public Property FalecidoPai As Boolean
        Public Property FalecidoMae As Boolean
        Public Property NumDocIdent As String
        Public Property TipoDocIdent As String
        Public Property Nome As String
        Public Property DataNascimento As String
        Public Property Sexo As String
        Public Property NivelEnsino As String
        Public Property Turma As String
        Public Property Processo As String
        Public Property NumeroOrdem As String
        Public Property NomePai As String
        Public Property NomeMae As String
        Public Property DistritoNaturalidade As String
        Public Property ConcelhoNaturalidade As String
        Public Property Naturalidade As String
        Public Property IDAluno As Integer
        Public Property EscalaoASE As String
        Public Property CodigoEscola As String
        Public Property FormacaoPai As String
        Public Property FormacaoMae As String
        ''' <summary>The year (D_NomeAnoEscolar) of the enrolment the record comes from; 0 unless set.</summary>
        Public Property idAnoNaMatricula As Integer

        Public Sub New(bi As Boolean, nif As Boolean, novaAtribuicao As Boolean, falecidoPai As Boolean, falecidoMae As Boolean,
                       numDocIdent As String, tipoDocIdent As String, nome As String, dataNascimento As String, sexo As String,
                       nivelEnsino As String, turma As String, processo As String, numeroOrdem As String, nomePai As String,
                       nomeMae As String, distritoNaturalidade As String, concelhoNaturalidade As String, naturalidade As String,
                       idAluno As Integer, escalaoASE As String, codigoEscola As String, formacaoPai As String, formacaoMae As String)
            Me.BI = bi
            Me.NIF = nif
            Me.NovaAtribuicao = novaAtribuicao
            Me.FalecidoPai = falecidoPai
            Me.FalecidoMae = falecidoMae
            Me.NumDocIdent = numDocIdent
            Me.TipoDocIdent = tipoDocIdent
            Me.Nome = nome
            Me.DataNascimento = dataNascimento
            Me.Sexo = sexo
            Me.NivelEnsino = nivelEnsino
            Me.Turma = turma
            Me.Processo = processo
            Me.NumeroOrdem = numeroOrdem
            Me.NomePai = nomePai
            Me.NomeMae = nomeMae
            Me.DistritoNaturalidade = distritoNaturalidade
            Me.ConcelhoNaturalidade = concelhoNaturalidade
            Me.Naturalidade = naturalidade
            Me.IDAluno = idAluno
            Me.EscalaoASE = escalaoASE
            Me.CodigoEscola = codigoEscola
            Me.FormacaoPai = formacaoPai
            Me.FormacaoMae = formacaoMae
        End Sub
    End Class

    ''' <summary>
    ''' One student's subject record of the exam export, with the padded fields ENEB.ExportAluDiscip
    ''' builds: the document number and type, the subject's exam code, its absences and its grade.
    ''' </summary>
    Public Class DTOExportacaoAlunoDisciplinaENEB
        Public Property Nome As String
        Public Property Processo As String
        Public Property NumDocIdent As String
        Public Property TipoDocIdent As String
        ''' <summary>The subject's exam code (DisciplinasENEB), padded to 4.</summary>
        Public Property Discip As String
        Public Property NomeDisciplina As String
        Public Property FaltasTotais As String
        Public Property FaltasInjustificadas As String
        Public Property Nota As String
        Public Property VPer2 As String
        Public Property VPer3 As String
        Public Property Per4 As String
        Public Property IDAluno As Integer

        Public Sub New(nome As String, processo As String, numDocIdent As String, tipoDocIdent As String, discip As String, nomeDisciplina As String,
                       faltasTotais As String, faltasInjustificadas As String, nota As String, vPer2 As String, vPer3 As String, per4 As String)
            Me.Nome = nome
            Me.Processo = processo
            Me.NumDocIdent = numDocIdent
            Me.TipoDocIdent = tipoDocIdent
            Me.Discip = discip
            Me.NomeDisciplina = nomeDisciplina
            Me.FaltasTotais = faltasTotais
            Me.FaltasInjustificadas = faltasInjustificadas
            Me.Nota = nota
            Me.VPer2 = vPer2
            Me.VPer3 = vPer3
            Me.Per4 = per4
        End Sub
    End Class

    ''' <summary>A school grade and its exam-scale equivalent for a teaching level and school year (EquivalenciaNotasENE).</summary>
    Public Class DTOEquivalenciaNota
        Public Property PK_EquivalenciaNotasENE As Integer
        Public Property AnoLectivo As Integer
        Public Property FK_NivelEnsino As Integer
        Public Property Nota As String
        Public Property NotaENE As String
    End Class
End Namespace
