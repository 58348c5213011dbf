' Builds one multi-page report book with one EA12 page for each enrolment in a class, optionally
' limited to chosen students, and returns it exported in the requested content type. For each
' enrolment it loads the student, postal code, photo, class, address data and active secondary
' qualification record, then derives display values such as the document number, validity date and
' year labels. These values fill a Formula object, which is copied into either the with-grades or
' without-grades variant before that variant is set on the page. Input is only read, and pages
' follow the order the enrolment query returns.
Imports MilaLia.Reporting
Imports Telerik.Reporting
Imports TalroZo.DALDTOs
Imports Relatorios.Profissional
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALIMAGENS
Imports i9.Services
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports Relatorios.Common

Namespace EnsinoSecundario.Impressao

Public Class EA12
    ''' <summary>
    ''' Caller options for one run; each Mostra flag is negated into a Suprime flag on the formula,
    ''' so False hides that section.
    ''' </summary>
    Public Class Input
        Public Property Id As String
        Public Property ContentType As [Shared].DownloadContentType
        Public Property TurmaId As Integer
        ''' <summary>
        ''' Starts as an empty list, which Print takes to mean every student in the class.
        ''' </summary>
        Public Property AlunosId As New List(Of Integer)
        Public Property Comentario As String
        Public Property BoletimNoTitulo As Boolean
        Public Property TituloObservacoes As String
        Public Property TextoRodape As String
        Public Property MostraTransferencia As Boolean
        Public Property MostraMoral As Boolean
        Public Property MostraAnoTurma As Boolean
        Public Property ComNotas As Boolean
        Public Property ComDisciplinas As Boolean
        Public Property DisciplinasDaMatricula As Boolean

        Public Property MostraAutorizacaoSaida As Boolean
        Public Property MostraAutorizacaoSaida_Livre As Boolean
        Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
        Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean
        Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
        Public Property MostraAutorizacaoSaida_Furos As Boolean
        Public Property MostraAutorizacaoSaida_Intervalos As Boolean
    End Class
    ''' <summary>
    ''' Returns the exported bytes of the whole book; the course and the services are shared by
    ''' every page, while all other lookups are repeated per enrolment.
    ''' </summary>
    Public Function Print(data As Input) As Byte()

        Dim query As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
            .Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)

        ' With no ids the query filters only by class, so all of the class's enrolments are
        ' printed.
        If data.AlunosId.Count > 0 Then
            query.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
        End If
        Dim matriculas As MatriculaCollection = query.ExecuteAsCollection(Of MatriculaCollection)()


        Dim book = New ReportBook()

        Dim service As New EnsinoBasico.CurriculosService
        Dim reportService As New ImpressoesService
        Dim utilService As New GLOBAL_.UtilService
        Dim alunoService As New EnsinoBasico.AlunoService

        ' Looked up once from the class and reused as NomeCurso on every page.
        Dim c = service.DaCursoDaTurma(data.TurmaId)

        For Each matricula As Matricula In matriculas
            Dim aluno As New IdentAluno(matricula.Fk_Aluno)
            Dim cp As New T_Codigos_Postai(aluno.Id_Codigo_Postal)
            Dim imagem As New Imagem(Imagem.Columns.Fk_Aluno, matricula.Fk_Aluno)
            Dim turma As New Turma(matricula.Fk_Turma)

            'Moradas do aluno
            Dim resultado As DTOMoradaNaturalidadeAluno = alunoService.Get_DadosMoradaNaturalidade(matricula.Fk_Aluno)

            ' Null or zero-length photos pass through unchanged; photos 200 px wide or narrower
            ' keep their original bytes and format, and only wider ones are re-encoded as JPEG at
            ' a width of 200.
            Dim foto As Byte() = imagem.ImagemX
            If foto IsNot Nothing Then
                If foto.Length > 0 Then
                    Using ms As New System.IO.MemoryStream(foto)
                        Using imagemData As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                            If imagemData.Width > 200 Then
                                foto = ms.ResizeAs(System.Drawing.Imaging.ImageFormat.Jpeg, 200, 0)
                            End If
                        End Using
                    End Using
                End If
            End If


            ' Priority is the other identification document, then BI, then Cedula, then passport;
            ' Cedula and Passaporte are only tested against DBNull.Value, and the result stays
            ' empty when none applies.
            Dim NumBI = ""
            If Not String.IsNullOrEmpty(aluno.OutroDocIdent) Then
                NumBI = aluno.OutroDocIdent
            ElseIf aluno.BiHasValue Then
                NumBI = aluno.Bi
            ElseIf aluno.Cedula IsNot DBNull.Value Then
                NumBI = aluno.Cedula
            ElseIf aluno.Passaporte IsNot DBNull.Value Then
                NumBI = aluno.Passaporte
            End If

            Dim DataValidade = ""
            ' A year of 1900 or earlier counts as no date, so an unset DateTime (year 1) prints as
            ' an empty string.
            If aluno.ValidadeDocIdent.Year > 1900 Then DataValidade = aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded

            ' Takes the student's record whose Activo is non-zero; it may be Nothing, which the
            ' Transita checks below guard against.
            Dim HabSecundario = DALIDENT.DB.Select() _
            .From(HabilitacoesSecundario.Schema) _
            .Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno) _
            .And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)()

            Dim ano = ""
            Dim anoCorrente = ""
            ' Maps level 14, 15 and 16 to the printed year label; anoCorrente moves one year ahead
            ' only when the matching Transita flag is set. For example, level 15 with
            ' Transita11Ano gives ano "11º/7º" and anoCorrente "12º/8º", while level 16 with
            ' Transita12Ano leaves anoCorrente empty. Any other level leaves both labels empty.
            Select Case matricula.Fk_Nivel
                Case 14
                    ano = "10º/6º"
                    If HabSecundario IsNot Nothing AndAlso HabSecundario.Transita10Ano = True Then
                        'Somos 10A e transitamos de ano podemos apresentar 11A
                        anoCorrente = "11º/7º"
                    Else
                        anoCorrente = ano
                    End If
                Case 15
                    ano = "11º/7º"
                    If HabSecundario IsNot Nothing AndAlso HabSecundario.Transita11Ano = True Then
                        'Somos 11A e transitamos de ano podemos apresentar 12A
                        anoCorrente = "12º/8º"
                    Else
                        anoCorrente = ano
                    End If
                Case 16
                    ano = "12º/8º"
                    If HabSecundario IsNot Nothing AndAlso HabSecundario.Transita12Ano = True Then
                        'Somos 12A e transitamos de ano fica em branco (fim do secundario)
                        anoCorrente = ""
                    Else
                        anoCorrente = ano
                    End If
            End Select



            Dim report As New Relatorios.Alunos.EA12


            Dim formula As New Relatorios.Alunos.EA12.Formula
            With formula

                ' Current school year is printed as "Y/Y+1" and the following one as "Y+1/Y+2",
                ' where Y is the class's AnoLectivo.
                .Anoletivo = String.Format("{0}/{1}", turma.AnoLectivo, turma.AnoLectivo + 1)
                .AnoLetivoSeguinte = String.Format("{0}/{1}", turma.AnoLectivo + 1, turma.AnoLectivo + 2)
                .NumProcesso = aluno.NumeroProcesso.ToString
                .Foto = foto
                .BoletimNoTitulo = data.BoletimNoTitulo
                .NomeAluno = aluno.Nome
                .NumBI = NumBI
                .Naturalidade = resultado.Naturalidade.Freguesia
                .DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded
                .NomePai = aluno.Pai
                .NomeMae = aluno.Mae
                .ResidenciaAluno = aluno.Residencia
                .LocalidadeAluno = cp.Localidade
                ' Prefers the mobile number and falls back to TELEFONE1 only when Telemovel is
                ' exactly the empty string.
                .TelefoneAluno = If(aluno.Telemovel = "", aluno.TELEFONE1, aluno.Telemovel)
                .NomeCurso = c.Nome
                .NEE = matricula.AlunoComNEE
                ' Suppression flags are the negation of the caller's Mostra options.
                .SuprimeMoral = data.MostraMoral = False
                .Comentario = data.Comentario
                .MostraMudarTurma = data.MostraTransferencia
                .Email = aluno.Email
                .SuprimeAutorizacaoSaidaEscola = data.MostraAutorizacaoSaida = False
                .DataValidade = DataValidade
                .NIF = aluno.NFiscal
                .NISS = aluno.SubsidioNumero
                .MostraAnoTurma = data.MostraAnoTurma

                .AnoAnterior = ano
                .AnoSeguinte = anoCorrente 'nextYear

                .TurmaAnterior = turma.Designacao

                .TextoRodape = data.TextoRodape
                .TituloObservacoes = data.TituloObservacoes
                .CodigoPostal4 = cp.Codigo
                .CodigoPostal3 = cp.CP3

                .Id = data.Id

                ' Each exit-permission sub-section is hidden when its Mostra option is False.
                .AutorizacaoSaida = New Relatorios.Alunos.SubAutorizacaoSaidaDaEscola.Formula With {
                    .Suprime_Acompanhado = data.MostraAutorizacaoSaida_Acompanhado = False,
                    .Suprime_Furos = data.MostraAutorizacaoSaida_Furos = False,
                    .Suprime_HoraAlmoco = data.MostraAutorizacaoSaida_HoraAlmoco = False,
                    .Suprime_Intervalos = data.MostraAutorizacaoSaida_Intervalos = False,
                    .Suprime_Livre = data.MostraAutorizacaoSaida_Livre = False,
                    .Suprime_UltimoTempo = data.MostraAutorizacaoSaida_UltimoTempo = False
                    }
                ' The subject data is turned into a typed list inside this block and disposed when
                ' the block ends, so it must not be used after End Using.
                Using Disciplinas = reportService.DaHabilitacoesParaImpressao(matricula.Fk_Aluno, data.ComNotas, data.ComDisciplinas, data.DisciplinasDaMatricula, turma.AnoLectivo)


                    ' And binds tighter than OrElse, so the condition reduces to ComNotas being
                    ' True; ComDisciplinas does not change which variant is chosen.
                    If data.ComNotas = True AndAlso data.ComDisciplinas = True OrElse data.ComNotas = True Then
                        Dim tmp = New Relatorios.Alunos.EA12.FormulaComNotas
                        ' The object returned by CopyValues is the one that receives the subjects
                        ' and is set on the report; the base formula is never set directly.
                        tmp = utilService.CopyValues(Of Relatorios.Alunos.EA12.Formula, Relatorios.Alunos.EA12.FormulaComNotas)(formula, tmp)

                        tmp.Disciplinas = Disciplinas.ToTypedList(Of Relatorios.Alunos.EA12.FormulaComNotas.Disciplina)

                        ' The second argument is True only when exporting to Excel.
                        report.SetFormula(tmp, data.ContentType = DownloadContentType.Excel)
                    Else
                        'year 
                        Dim anoX As Integer = matricula.Fk_Nivel + 1
                        Dim ano2 = ""
                        Select Case anoX
                            Case 14
                                ano2 = "10º/6º"
                            Case 15
                                ano2 = "11º/7º"
                            Case 16
                                ano2 = "12º/8º"
                        End Select
                        ' When the year and class are shown, the title uses the transition-aware
                        ' label instead of simply level plus one.
                        If data.MostraAnoTurma = True Then
                            ano2 = anoCorrente
                        End If
                        Dim tmp = New Relatorios.Alunos.EA12.FormulaSemNotas
                        tmp = utilService.CopyValues(Of Relatorios.Alunos.EA12.Formula, Relatorios.Alunos.EA12.FormulaSemNotas)(formula, tmp)

                        tmp.Disciplinas = Disciplinas.ToTypedList(Of Relatorios.Alunos.EA12.FormulaSemNotas.Disciplina)

                        tmp.TituloAno = ano2

                        report.SetFormula(tmp, data.ContentType = DownloadContentType.Excel)
                    End If
                End Using
            End With

            ' One page per enrolment; the book is exported only once, after the loop.
            book.AddPage(report)
        Next

        ' Uses the same content type that decided the Excel flag passed to each page's formula.
        Return book.Export(data.ContentType)
    End Function
End Class
End Namespace
