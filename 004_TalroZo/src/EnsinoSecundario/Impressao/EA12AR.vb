' Builds one report page per enrolment of a class, optionally narrowed to chosen students, and
' exports all pages together as a single byte array. For each enrolment it loads identity,
' postcode, photo, class, residence and active habilitation records. From these it picks a
' document number, a validity date and year labels, then fills one shared formula object from them
' and from the Input flags. That formula is copied into either a with-grades or a without-grades
' variant, together with the subject table, before the page is added to the book.
Imports System.IO
Imports System.Data
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico.Impressao
Imports TalroZo.EnsinoBasico
Imports MilaLia.Reporting
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports TalroZo.GLOBAL_
Imports Relatorios.Alunos
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions

Namespace EnsinoSecundario.Impressao
Public Class EA12AR
    ''' <summary>
    ''' Print options, read once per call; every Mostra* flag here reaches the report inverted as a
    ''' Suprime* value.
    ''' </summary>
    Public Class Input
        Public Property Id As String
        Public Property ContentType As DownloadContentType

        Public Property TurmaId As Integer
        ''' <summary>
        ''' Starts as an empty list so Print can test Count without a null check; empty means every
        ''' enrolment of the class.
        ''' </summary>
        Public Property AlunosId As List(Of Integer) = New List(Of Integer)
        Public Property Comentario As String

        Public Property BoletimNoTitulo As Boolean
        Public Property TituloObservacoes As String
        Public Property TextoRodape As String
        Public Property MostraTransferencia As Boolean
        Public Property MostraMoral As Boolean

        Public Property MostraAnoTurma As Boolean

        ''' <summary>
        ''' ComNotas alone decides which formula variant is used; ComDisciplinas and
        ''' DisciplinasDaMatricula only reach the subject query.
        ''' </summary>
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
    ''' Returns the whole book exported in data.ContentType, with one page per matching enrolment in
    ''' the order the collection returns them.
    ''' </summary>
    Public Function Print(ByVal data As Input) As Byte()


        Dim matriculas = _
            DALENSINOBASICO.DB.Select().From(Matricula.Schema) _
              .Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)

        ' The student filter is added to the same query builder only when ids were given, so an
        ' empty list keeps the class-only filter.
        If (data.AlunosId.Count > 0) Then
            matriculas.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
        End If

        Dim colMatriculas = matriculas.ExecuteAsCollection(Of MatriculaCollection)()

        Dim book As New Telerik.Reporting.ReportBook
        Dim srvCurriculos As New EnsinoBasico.CurriculosService
        Dim srvImpressoes As New ImpressoesService
        Dim srvUtils As New UtilService
        Dim srvAlunos = New GLOBAL_.AlunoService
        ' The course is looked up once for the requested class and shared by every page.
        Dim turmaCurso As DTOCursoTurma = srvCurriculos.DaCursoDaTurma(data.TurmaId)

        For Each matriculaAluno As Matricula In colMatriculas


            Dim ident As New IdentAluno(matriculaAluno.Fk_Aluno)
            Dim locAluno As New T_Codigos_Postai(ident.Id_Codigo_Postal)
            Dim foto As New DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, matriculaAluno.Fk_Aluno)
            Dim turmaAluno As New Turma(matriculaAluno.Fk_Turma)
            Dim residencia As DTOMoradaNaturalidadeAluno = srvAlunos.Get_DadosMoradaNaturalidade(matriculaAluno.Fk_Aluno)
            ' Photos wider than 200 pixels are re-encoded as JPEG via ResizeAs with width 200 and
            ' height argument 0; for example a 640-pixel-wide photo is replaced, while a
            ' 150-pixel-wide one is passed through as stored.
            Dim pic As Byte() = foto.ImagemX
            If pic IsNot Nothing AndAlso pic.Length > 0 Then
                Using stream_pic = New System.IO.MemoryStream(pic)
                    Using pic_decode = System.Drawing.Image.FromStream(stream_pic)
                    If pic_decode.Width > 200 Then
                        pic = stream_pic.ResizeAs(System.Drawing.Imaging.ImageFormat.Jpeg, 200, 0)
                    End If
                    End Using
                End Using
            End If
            ' Document number priority: OutroDocIdent, then Bi when BiHasValue, then Cedula, then
            ' Passaporte; it stays empty when none applies.
            Dim numero_doc As String = ""
            If Not String.IsNullOrEmpty(ident.OutroDocIdent) Then
                numero_doc = ident.OutroDocIdent
            ElseIf ident.BiHasValue Then
                numero_doc = ident.Bi
            ElseIf ident.Cedula IsNot DBNull.Value Then
                numero_doc = ident.Cedula
            ElseIf ident.Passaporte IsNot DBNull.Value Then
                numero_doc = ident.Passaporte
            End If
            Dim validade_bi As String = ""
            ' Only dates after year 1900 are printed, so an unset validity date leaves the field
            ' blank.
            If ident.ValidadeDocIdent.Year > 1900 Then
                validade_bi = ident.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded()
            End If

            ' Takes the student's habilitation record whose Activo is non-zero; the year cases
            ' below test it for Nothing before reading its Transita flags.
            Dim hb = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema) _
            .Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matriculaAluno.Fk_Aluno) _
            .And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteSingle(Of HabilitacoesSecundario)()

            Dim Ano_Anterior As String = ""
            Dim Ano_Seguinte As String = ""
            ' Example: an 11th-year enrolment gives "7º" as previous year, and "8º" as next only
            ' when Transita11Ano is set, otherwise "7º" again; a 12th-year transition leaves the
            ' next label empty, and other levels leave both empty.
            Select Case matriculaAluno.Fk_Nivel

                Case TipoNivel.Secundario_10_Ano
                    Ano_Anterior = "6º"
                    If hb IsNot Nothing AndAlso hb.Transita10Ano Then
                        Ano_Seguinte = "7º"
                    Else
                        Ano_Seguinte = Ano_Anterior
                    End If

                Case TipoNivel.Secundario_11_Ano
                    Ano_Anterior = "7º"
                    If hb IsNot Nothing AndAlso hb.Transita11Ano Then
                        Ano_Seguinte = "8º"
                    Else
                        Ano_Seguinte = Ano_Anterior
                    End If

                Case TipoNivel.Secundario_12_Ano
                    Ano_Anterior = "8º"
                    If hb IsNot Nothing AndAlso hb.Transita12Ano Then
                        Ano_Seguinte = ""
                    Else
                        Ano_Seguinte = Ano_Anterior
                    End If

            End Select

            Dim rpt As New Relatorios.Alunos.EA12AR
            Dim par As New Relatorios.Alunos.EA12AR.Formula
            ' For AnoLectivo N these give "N/N+1" for the current school year and "N+1/N+2" for
            ' the following one.
            par.Anoletivo = String.Join(Of Integer)("/", {turmaAluno.AnoLectivo, turmaAluno.AnoLectivo + 1})
            par.AnoLetivoSeguinte = String.Join(Of Integer)("/", {turmaAluno.AnoLectivo + 1, turmaAluno.AnoLectivo + 2})

            par.NumProcesso = ident.NumeroProcesso.ToString()
            par.Foto = pic
            par.BoletimNoTitulo = data.BoletimNoTitulo
            par.NomeAluno = ident.Nome
            par.NumBI = numero_doc

            par.Naturalidade = residencia.Naturalidade.Freguesia
            par.DataNascimento = ident.Nascimento.To_ddmmyyyy_ZeroPadded()
            par.NomePai = ident.Pai
            par.NomeMae = ident.Mae
            par.ResidenciaAluno = ident.Residencia

            par.LocalidadeAluno = locAluno.Localidade
            ' Uses the mobile number unless it is an empty string, then falls back to TELEFONE1.
            par.TelefoneAluno = If(ident.Telemovel = "", ident.TELEFONE1, ident.Telemovel)
            par.NomeCurso = turmaCurso.Nome
            par.NEE = matriculaAluno.AlunoComNEE
            par.SuprimeMoral = Not data.MostraMoral
            par.Comentario = data.Comentario
            par.MostraMudarTurma = data.MostraTransferencia
            par.Email = ident.Email
            par.SuprimeAutorizacaoSaidaEscola = Not data.MostraAutorizacaoSaida
            par.DataValidade = validade_bi
            par.NIF = ident.NFiscal
            par.NISS = ident.SubsidioNumero
            par.MostraAnoTurma = data.MostraAnoTurma
            par.AnoAnterior = Ano_Anterior
            par.AnoSeguinte = Ano_Seguinte
            par.TurmaAnterior = turmaAluno.Designacao
            par.TextoRodape = data.TextoRodape
            par.TituloObservacoes = data.TituloObservacoes
            par.CodigoPostal4 = locAluno.Codigo
            par.CodigoPostal3 = locAluno.CP3

            par.Id = data.Id
            ' Each exit-authorisation option is suppressed independently; these only matter when
            ' the whole section is not suppressed by SuprimeAutorizacaoSaidaEscola.
            par.AutorizacaoSaida = New Relatorios.Alunos.SubAutorizacaoSaidaDaEscola.Formula() With {
                .Suprime_Acompanhado = Not data.MostraAutorizacaoSaida_Acompanhado,
                .Suprime_Furos = Not data.MostraAutorizacaoSaida_Furos,
                .Suprime_HoraAlmoco = Not data.MostraAutorizacaoSaida_HoraAlmoco,
                .Suprime_Intervalos = Not data.MostraAutorizacaoSaida_Intervalos,
                .Suprime_Livre = Not data.MostraAutorizacaoSaida_Livre,
                .Suprime_UltimoTempo = Not data.MostraAutorizacaoSaida_UltimoTempo
            }

            ' The subject table is disposed at the end of each iteration, after the chosen formula
            ' has been filled from it.
            Using dt_disciplinas = srvImpressoes.DaHabilitacoesParaImpressao(matriculaAluno.Fk_Aluno, data.ComNotas, data.ComDisciplinas, data.DisciplinasDaMatricula, turmaAluno.AnoLectivo)

                ' This condition is true exactly when ComNotas is set, whatever ComDisciplinas
                ' holds.
                If (data.ComNotas AndAlso data.ComDisciplinas) OrElse (data.ComNotas) Then

                    Dim formulaComNotas As New Relatorios.Alunos.EA12AR.FormulaComNotas
                    ' CopyValues returns the target filled from par, and the result is assigned
                    ' back to the variable.
                    formulaComNotas = srvUtils.CopyValues(par, formulaComNotas)
                    formulaComNotas.Disciplinas = dt_disciplinas.ToTypedList(Of Relatorios.Alunos.EA12AR.FormulaComNotas.Disciplina)
                    ' The second argument is true only for the Online content type.
                    rpt.SetFormula(formulaComNotas, data.ContentType = DownloadContentType.Online)
                Else
                    ' The title is chosen from the level value one above the enrolment's; for
                    ' example, if that value equals Secundario_11_Ano the title is "7º/2º", and
                    ' any other value leaves it empty.
                    Dim curAnoAluno = matriculaAluno.Fk_Nivel + 1

                    Dim newTitulo As String = ""

                    Select Case curAnoAluno


                        Case TipoNivel.Secundario_10_Ano
                            newTitulo = "6º/1º"
                        Case TipoNivel.Secundario_11_Ano
                            newTitulo = "7º/2º"
                        Case TipoNivel.Secundario_12_Ano
                            newTitulo = "8º/3º"

                    End Select

                    ' When the year and class are shown, the title is replaced by the next-year
                    ' label worked out above, which may itself be empty.
                    If data.MostraAnoTurma Then
                        newTitulo = Ano_Seguinte
                    End If

                    'com disciplinas e sem notas (tb não imprime notas mas aparecem disciplinas)
                    Dim formulaSemNotas As New Relatorios.Alunos.EA12AR.FormulaSemNotas

                    formulaSemNotas = srvUtils.CopyValues(par, formulaSemNotas)
                    formulaSemNotas.Disciplinas = dt_disciplinas.ToTypedList(Of Relatorios.Alunos.EA12AR.FormulaSemNotas.Disciplina)
                    formulaSemNotas.TituloAno = newTitulo
                    rpt.SetFormula(formulaSemNotas, data.ContentType = DownloadContentType.Online)

                End If


            End Using

            book.AddPage(rpt)

        Next

        ' With no matching enrolments, the book is exported with no pages.
        Return book.Export(data.ContentType)
    End Function
End Class
End Namespace
