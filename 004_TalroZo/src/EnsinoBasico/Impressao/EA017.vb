' Produces one separately exported report per enrolment (matricula) of a class, returning the
' files as a list rather than as one combined book. Print selects the class's matriculas,
' optionally limited to chosen students. For each one it gathers identity, guardian, address,
' photo, instrument, subject and level data into a Relatorios.Alunos.AE017.Formula. Class-wide
' level flags are read once before the loop from VerificaAnoTurmaPelaTurma and shared by every
' student. The nested Input class supplies the class id, the student filter, the texts and the
' exit-authorisation display options.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALPROCESSOS
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarDal.DALMISI
Imports MilaLia.Utilizadores
Imports System.Data
Imports System.Linq
Imports MilaLia.Avaliacoes
Imports System.Collections.Generic
Imports SubSonic
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.ReciboUtil
Imports TalroZo.DALDTOs
Imports InovarDal.DALAPOIOS.CONTABILIDADE
Imports InovarDal.DALPROCESSOS.MENSALIDADES
Imports TalroZo.DADOS_
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Auxilio
Imports TalroZo.FATURACAO.DTOs
Imports TalroZo.DayZero
Imports InovarDal.DALAPOIOS
Imports TalroZo.Utilizadores
Imports i9.Services
Imports InovarDal.DALAVALIACOES
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo._Enums
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Threading
Imports InovarDal.DALENSINOBASICO.Impressao
Imports Extensions = i9.Services.Extensions
Imports InovarDal

Namespace EnsinoBasico.Impressao


    Public Class EA017
        ''' <summary>
        ''' Returns the exported bytes of each student's report, in query order; the list is empty
        ''' when no matricula matches.
        ''' </summary>
        Public Function Print(data As Input) As List(Of Byte())
            '==================================================================================
            '1. OBTEM DADOS
            '==================================================================================
            Dim qy As SqlQuery = DALENSINOBASICO.DB.Select().From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)
            ' An empty AlunosId prints the whole class; otherwise only the listed students within
            ' that class are printed.
            If data.AlunosId.Count > 0 Then
                qy.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
            End If
            Dim matriculas As MatriculaCollection = qy.ExecuteAsCollection(Of MatriculaCollection)()
            Dim listReports As List(Of Byte()) = New List(Of Byte())

            Dim servTurma As New TurmaServiceNovoLayout
            Dim servMatricula As New MatriculaService
            Dim servUtil As New UtilService
            Dim impressoesService As New ImpressoesServiceNovoLayout
            Dim _matriculaArtisticoService = New EnsinoArtistico.MatriculaArtisticoServiceNew

            ' Read once for the class and later indexed directly by NivelEnsino.Oportunidade,
            ' Cidadania and Vocacional. The dictionary must contain all three keys, or building
            ' the formula throws KeyNotFoundException.
            Dim anovalidade As Dictionary(Of NivelEnsino, Boolean) = servTurma.VerificaAnoTurmaPelaTurma(data.TurmaId)

            '==================================================================================
            '2. CRIA RELATÓRIO
            '==================================================================================

            For Each mat As Matricula In matriculas

                Dim dtoEe As DTOEncEducacao = servMatricula.DaDadosEncarregadoEducacaoPelaMatricula(mat.Pk_Matricula)
                Dim aluno As IdentAluno = New IdentAluno(mat.Fk_Aluno)
                Dim codPos As New T_Codigos_Postai(aluno.Id_Codigo_Postal)
                Dim imagemAluno As New Imagem(Imagem.Columns.Fk_Aluno, mat.Fk_Aluno)
                Dim turmaMatricula As Turma = New Turma(mat.Fk_Turma)

                Dim _instrumento As New DALENSINOBASICO.Instrumento(mat.Fk_Instrumento)

                Dim servAluno As New AlunoService
                Dim dtoMoradaNaturalidade As DTOMoradaNaturalidadeAluno = servAluno.Get_DadosMoradaNaturalidade(mat.Fk_Aluno)
                Dim foto As Byte() = imagemAluno.ImagemX

                ' Photos wider than 200 pixels are re-encoded as JPEG from the same stream while
                ' it is still open; all others pass through as stored.
                If Not foto Is Nothing AndAlso foto.Length > 0 Then
                    Using ms As IO.MemoryStream = New IO.MemoryStream(foto)
                        Using telerikImage As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                        If telerikImage.Width > 200 Then
                            foto = MilaLia.Core.Extensions.Images.ResizeAs(ms, System.Drawing.Imaging.ImageFormat.Jpeg, 200, 0)
                        End If
                        End Using
                    End Using
                End If


                '"Cria PDF Report"
                Dim report_ As New Relatorios.Alunos.AE017
                Dim formula As Relatorios.Alunos.AE017.Formula

                Dim listaDisciplinas As List(Of Relatorios.Alunos.AE017.Formula.Disciplina) = CursoArtisticoHelper.daDisciplinasAlunoMatricula(mat.Pk_Matricula).ToTypedList(Of Relatorios.Alunos.AE017.Formula.Disciplina)()
                'Os cursos de música devem mostrar sempre o instrumento e não o da escola regular (caso haja)

                Dim _instrumentoDescricao As String = _instrumento.Descricao

                ' Document number by precedence: OutroDocIdent if non-empty, then Bi when
                ' BiHasValue, then Cedula, then Passaporte when they are not DBNull.Value. When
                ' none applies, the field stays empty.
                Dim numBI As String = ""
                If Not String.IsNullOrEmpty(aluno.OutroDocIdent) Then
                    numBI = aluno.OutroDocIdent
                ElseIf aluno.BiHasValue Then 'Funcao BiHasValue => Verifica simultaneamente que NAO é dbNull e <> 0
                    numBI = aluno.Bi
                ElseIf aluno.Cedula IsNot DBNull.Value Then
                    numBI = aluno.Cedula
                ElseIf aluno.Passaporte IsNot DBNull.Value Then
                    numBI = aluno.Passaporte
                End If

                Dim validade As String = ""
                ' A validity date in year 1900 or earlier leaves the field empty; later dates are
                ' printed through To_ddmmyyyy_ZeroPadded.
                If aluno.ValidadeDocIdent.Year > 1900 Then
                    validade = aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
                End If

                Dim designacaoAnoEscolar As String = servUtil.Get_DesignacaoAnoEscolar(mat.Fk_Nivel, False)
                ' The "º Ano" suffix is appended only when Fk_Nivel is below 9: level 8 gets it,
                ' while level 9 and above keep the designation as returned.
                If mat.Fk_Nivel < 9 Then designacaoAnoEscolar &= "º Ano"

                ' The formula below indexes this dictionary by "LEI" and "LEII", so both keys must
                ' be present or a KeyNotFoundException is thrown.
                Dim dicLei As Dictionary(Of String, String) = impressoesService.DaDadosParaEB017eEB100(mat.Pk_Matricula)

                ' TelefoneAluno prefers the mobile number and falls back to TELEFONE1 when
                ' Telemovel is empty; in VB, comparing Nothing with "" also yields True. For an
                ' AnoLectivo of N, the years read "N/N+1" and "N+1/N+2". OitavoAno, QuartoAno and
                ' SextoAno are True only when Fk_Nivel is 12, 8 and 10 respectively. OpoCidAno is
                ' True when either the Oportunidade or the Cidadania flag is set. Each Suprime_
                ' flag of the exit authorisation is the negation of the matching
                ' MostraAutorizacaoSaida_ option, so an option left False gives Suprime_ True.
                formula =
                    New Relatorios.Alunos.AE017.Formula With {
                        .Foto = foto,
                        .Comentario = data.Comentario,
                       .NumProcesso = aluno.NumeroProcesso.ToString,
                       .Naturalidade = dtoMoradaNaturalidade.Naturalidade.Freguesia,
                       .ResidenciaAluno = aluno.Residencia,
                       .LocalidadeAluno = codPos.Localidade,
                       .TelefoneAluno = If(aluno.Telemovel = "", aluno.TELEFONE1, aluno.Telemovel),
                       .Email = aluno.Email,
                       .NomeEE = dtoEe.Nome,
                       .TelefoneEE = dtoEe.Telefone,
                       .NomeAluno = aluno.Nome,
                       .BoletimNoTitulo = data.BoletimNoTitulo,
                       .AnoLectivo = String.Join("/", turmaMatricula.AnoLectivo, turmaMatricula.AnoLectivo + 1),
                       .AnoLectivoSeguinte = String.Join("/", turmaMatricula.AnoLectivo + 1, turmaMatricula.AnoLectivo + 2),
                       .TituloObservacoes = data.TituloObservacoes,
                       .Observacoes = data.TextoRodape,
                       .TurmaAnterior = turmaMatricula.Designacao,
                       .Id = data.Id,
                       .NumBI = numBI,
                       .DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded,
                       .NomePai = aluno.Pai,
                       .NomeMae = aluno.Mae,
                       .NEE = mat.AlunoComNEE,
                       .DataValidade = validade,
                       .NIF = aluno.NFiscal,
                       .NISS = aluno.SubsidioNumero,
                       .AnoAnterior = designacaoAnoEscolar,
                       .MudarDeEscola = data.MudancaEscola,
                       .LEI = dicLei("LEI"),
                       .LEII = dicLei("LEII"),
                       .OitavoAno = mat.Fk_Nivel = 12,
                       .OpoCidAno = anovalidade(NivelEnsino.Oportunidade) OrElse anovalidade(NivelEnsino.Cidadania),
                       .QuartoAno = mat.Fk_Nivel = 8,
                       .SextoAno = mat.Fk_Nivel = 10,
                       .CodigoPostal4 = codPos.Codigo,
                       .CodigoPostal3 = codPos.CP3,
                       .Vocacional = anovalidade(NivelEnsino.Vocacional),
                       .Parentesco = dtoEe.Parentesco,
                       .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                       .MostraAnoTurma = data.MostraAnoSeguinte,
                       .Disciplinas = listaDisciplinas,
                       .Instrumento = _instrumentoDescricao,
.AutorizacaoSaida = New Relatorios.Alunos.SubAutorizacaoSaidaDaEscola.Formula With {
                            .Suprime_Acompanhado = Not data.MostraAutorizacaoSaida_Acompanhado,
                            .Suprime_Furos = Not data.MostraAutorizacaoSaida_Furos,
                            .Suprime_HoraAlmoco = Not data.MostraAutorizacaoSaida_HoraAlmoco,
                            .Suprime_Intervalos = Not data.MostraAutorizacaoSaida_Intervalos,
                            .Suprime_Livre = Not data.MostraAutorizacaoSaida_Livre,
                            .Suprime_UltimoTempo = Not data.MostraAutorizacaoSaida_UltimoTempo}
                        }

                '" PODE SER UTILIZADO DE FORMA ULTERIOR, QUANDO FOR DEFINIDO O TRANSITA NO DIA ZERO"
                Dim ano As String = ""
                ' Only when MostraAnoSeguinte is set: a TransitaExtenso of Aprovado, Transita,
                ' Apto or Desenvolveu picks the designation of level Fk_Nivel + 1. Any other value
                ' keeps the current level's designation.
                If data.MostraAnoSeguinte Then
                    Select Case mat.TransitaExtenso
                        Case "Aprovado", "Transita", "Apto", "Desenvolveu"
                            ano = servUtil.Get_DesignacaoAnoEscolar(mat.Fk_Nivel + 1, False)
                        Case Else
                            ano = servUtil.Get_DesignacaoAnoEscolar(mat.Fk_Nivel, False)
                    End Select
                End If


                ' The second argument is True only when the content type is Print. Each report is
                ' then exported on its own and appended to the result list.
                report_.SetFormula(formula, data.ContentType = DownloadContentType.Print)
                listReports.Add(report_.Export(data.ContentType))
            Next

            Return listReports
        End Function

        ''' <summary>
        ''' Request options; the texts and flags are copied unchanged into each student's formula.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property ContentType As DownloadContentType
            Public Property TurmaId As Int32
            ''' <summary>
            ''' Starts as an empty list so Print can test Count without a null check.
            ''' </summary>
            Public Property AlunosId As List(Of Int32) = New List(Of Int32)()
            Public Property Comentario As String
            Public Property BoletimNoTitulo As Boolean
            Public Property TituloObservacoes As String
            Public Property TextoRodape As String
            Public Property MostraAnoSeguinte As Boolean       'indica se deve apresentar o ano para o qual transitam os alunos
            Public Property MudancaEscola As Boolean
            Public Property ApenasDadosDoAlunoEEncEdc As Boolean
            Public Property MostraAutorizacaoSaida As Boolean
            Public Property MostraAutorizacaoSaida_Livre As Boolean
            Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
            Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean
            Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
            Public Property MostraAutorizacaoSaida_Furos As Boolean
            Public Property MostraAutorizacaoSaida_Intervalos As Boolean
        End Class

    End Class

End Namespace
