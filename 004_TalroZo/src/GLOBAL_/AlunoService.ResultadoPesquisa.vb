' Builds the text shown for a student in search results and bulk-loads the student rows that feed
' it. Load reads identity columns for the requested ids in chunks of 2000. It can also attach
' access-login e-mails, matched to students by process number. DaResultadoPesquisaPor then checks
' the loaded properties, the logins and the guardian rows in _DTDadosEEParaPesquisa against a
' search term, and lists each matching field under the student's name. Numeric terms are tried
' against numeric identifiers first, and text matching runs only when the term is not numeric or
' nothing numeric matched. The remaining classes are plain data holders for year, class and
' enrolment details.
Imports InovarDal
Imports SubSonic
Imports System.Text
Imports System.Linq.Expressions
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports InovarDal.DALIDENT
Imports InovarDal.DALProfissionais
Imports System.Linq
Imports MilaLia.Core.Web

Namespace GLOBAL_
Partial Public Class AlunoService

    Partial Private Class AlunoFiltradoParaPesquisa

        ''' <summary>
        ''' Returns the student's name followed by one line per matched field, each line written as
        ''' vbCrLf plus "*      label: value". For example, a term "123" with Bi = 123 gives the
        ''' name, a line break, then a blank-line break and " *      BI: 123". If nothing matches,
        ''' the result is just the name line.
        ''' </summary>
        Public Function DaResultadoPesquisaPor(pesquisa As String, noAgregado As Boolean, UsaProfissional As Boolean, UsaRecorrente As Boolean) As String
            Dim serviceUtil = New UtilService()
            ' Numeric detection uses the trimmed term. The integer used in the comparisons below
            ' comes from UtilService.CInteger on the raw term.
            Dim pesquisaNumerica As Boolean = IsNumeric(Trim(pesquisa))
            Dim pesquisaInt As Integer = serviceUtil.CInteger(pesquisa)

            Dim resultadoPesquisa As New StringBuilder
            Dim itemPesquisa = "{0} *      {1}: {2}"

            resultadoPesquisa.AppendLine(Nome)
            ' This length is remembered so the text block below can tell whether the numeric block
            ' appended anything.
            Dim tamanhoSemItens As Integer = resultadoPesquisa.Length

            If pesquisaNumerica Then
                ' Select Case True evaluates the cases in order and stops at the first true one,
                ' so at most one numeric field is reported. If both Bi and NFiscal equal the term,
                ' only the BI line appears. The parents' tax numbers are considered only when
                ' noAgregado is set.
                Select Case True
                    Case Bi = pesquisaInt
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "BI", Bi)

                    Case NFiscal = pesquisaInt
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº Contrib.", NFiscal)

                    Case NFiscalPai = pesquisaInt AndAlso noAgregado
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº Contrib. (Pai)", NFiscalPai)

                    Case NFiscalMae = pesquisaInt AndAlso noAgregado
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº Contrib. (Mãe)", NFiscalMae)

                    ' These three fields are compared after CInteger conversion, so they take part
                    ' in numeric matching alongside the Integer fields.
                    Case serviceUtil.CInteger(NArquivoMorto) = pesquisaInt
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº Arquivo.", NArquivoMorto)

                    Case serviceUtil.CInteger(Nib) = pesquisaInt
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "NIB", Nib)

                    Case serviceUtil.CInteger(NumSigo) = pesquisaInt
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº SIGO", NumSigo)
                End Select
            End If
            ' Text matching runs for any non-numeric term, such as "12AB". A numeric term such as
            ' "999" also reaches it when no numeric identifier equalled it, so a substring hit
            ' inside Nib or Iban can still be reported.
            If Not pesquisaNumerica OrElse resultadoPesquisa.Length = tamanhoSemItens Then
                ' The term is normalised once with NormComp2, and each field is normalised the
                ' same way before comparison. InStr with CompareMethod.Text is case-insensitive,
                ' and a nonzero position counts as a match. Unlike the numeric block, every
                ' matching field here is appended, not just the first.
                Dim pesquisaNormList = NormComp2(pesquisa)

                If noAgregado Then
                    ' Parent names, like the parent e-mails further down, are searched only when
                    ' noAgregado is set. Empty fields are skipped before normalising.
                    If Not Pai.NullOrEmpty() AndAlso InStr(NormComp2(Pai), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Pai", Pai)
                    End If
                    If Not Mae.NullOrEmpty() AndAlso InStr(NormComp2(Mae), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Mãe", Mae)
                    End If
                End If
                If Not N_Benef.NullOrEmpty() AndAlso InStr(NormComp2(N_Benef), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº Benef", N_Benef)
                End If
                If Not Cedula.NullOrEmpty() AndAlso InStr(NormComp2(Cedula), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Cédula", Cedula)
                End If
                If Not Passaporte.NullOrEmpty() AndAlso InStr(NormComp2(Passaporte), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Passaporte", Passaporte)
                End If
                If Not Nib.NullOrEmpty() AndAlso InStr(NormComp2(Nib), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "NIB", Nib)
                End If
                If Not NArquivoMorto.NullOrEmpty() AndAlso InStr(NormComp2(NArquivoMorto), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº Arquivo", NArquivoMorto)
                End If
                If Not NumSigo.NullOrEmpty() AndAlso InStr(NormComp2(NumSigo), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nº SIGO", NumSigo)
                End If
                If Not Iban.NullOrEmpty() AndAlso InStr(NormComp2(Iban), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "IBAN", Iban)
                End If
                If Not Swift_Bic.NullOrEmpty() AndAlso InStr(NormComp2(Swift_Bic), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Swift/Bic", Swift_Bic)
                End If
                If Not Email.NullOrEmpty() AndAlso InStr(NormComp2(Email), pesquisaNormList, CompareMethod.Text) Then
                    resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "EMail", Email)
                End If
                If noAgregado Then
                    If Not Email_Pai.NullOrEmpty() AndAlso InStr(NormComp2(Email_Pai), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "EMail (Pai)", Email_Pai)
                    End If
                    If Not Email_Mae.NullOrEmpty() AndAlso InStr(NormComp2(Email_Mae), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "EMail (Mãe)", Email_Mae)
                    End If

                    ' EMailsAcessos is filled only when Load ran with
                    ' preencherUtilizadoresAppAluno, so it may be Nothing here. Each login whose
                    ' e-mail contains the term adds its own line, labelled with its Parentesco.
                    If Not IsNothing(EMailsAcessos) AndAlso EMailsAcessos.Any() Then
                        For Each login In EMailsAcessos.Where(Function(x) Not x.Email.NullOrEmpty() AndAlso InStr(NormComp2(x.Email), pesquisaNormList, CompareMethod.Text) <> 0)
                            Dim item = $"Login acesso ({login.Parentesco})"

                            resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, item, login.Email)
                        Next
                    End If
                End If
            End If

            ' Guardian rows are searched whenever noAgregado is set, whatever the numeric outcome
            ' above. Their matches are appended after any earlier lines.
            If noAgregado Then
                ' Recomputed here because the earlier normalised term is scoped to the text search block.
                Dim pesquisaNormList = NormComp2(pesquisa)


                ' DataTable.Select filters the shared guardian table with an expression built from
                ' this student's Pk_IdentAluno. Each returned row is checked field by field, and
                ' each field is read with an empty-string default.
                For Each DadosEE As DataRow In _DTDadosEEParaPesquisa.Select("FK_Aluno = " & Pk_IdentAluno & "")
                    Dim EENome As String = DadosEE.Try("Nome", "")
                    Dim EEBI As String = DadosEE.Try("DocIdent", "")
                    Dim EENIF As String = DadosEE.Try("NIF", "")
                    Dim EEEMail As String = DadosEE.Try("Email", "")
                    Dim EEEmailInstitucional As String = DadosEE.Try("EmailInstitucional", "")

                    If InStr(NormComp2(EENome), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Nome (EE)", EENome)
                    End If
                    If InStr(NormComp2(EEBI), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "BI (EE)", EEBI)
                    End If
                    If InStr(NormComp2(EENIF), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "NIF (EE)", EENIF)
                    End If
                    If InStr(NormComp2(EEEMail), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Email (EE)", EEEMail)
                    End If
                    If InStr(NormComp2(EEEmailInstitucional), pesquisaNormList, CompareMethod.Text) Then
                        resultadoPesquisa.AppendFormat(itemPesquisa, vbCrLf, "Email instit. (EE)", EEEmailInstitucional)
                    End If

                Next

            End If

            Return resultadoPesquisa.ToString()
        End Function

        ''' <summary>
        ''' Loads the search view of each requested student and returns it keyed by Pk_IdentAluno,
        ''' the key that DaResultadoPesquisaPor's guardian filter also uses. Only the listed columns
        ''' are selected, and ExecuteTypedList maps them onto the class's properties by column name.
        ''' </summary>
        Public Shared Function Load(idsAlunos As List(Of Integer), Optional preencherUtilizadoresAppAluno As Boolean = False) As Dictionary(Of Integer, AlunoFiltradoParaPesquisa)
            Dim serviceUtil As New UtilService

            Dim alunos As New List(Of AlunoFiltradoParaPesquisa)


            ' The ids are split into lists of at most 2000, so each IN clause stays bounded. For
            ' example, 4500 ids lead to three queries whose results are concatenated.
            For Each idsAlunosChunck As List(Of Integer) In serviceUtil.GetSplittedList(idsAlunos, 2000)
                alunos.AddRange(DB.Select(
                                          IdentAluno.Columns.Pk_IdentAluno,
                                          IdentAluno.Columns.Nome,
                                          IdentAluno.Columns.Bi,
                                          IdentAluno.Columns.NFiscal,
                                          IdentAluno.Columns.NFiscalPAI,
                                          IdentAluno.Columns.NFiscalMAE,
                                          IdentAluno.Columns.NArquivoMorto,
                                          IdentAluno.Columns.Pai,
                                          IdentAluno.Columns.Mae,
                                          IdentAluno.Columns.N_Benef,
                                          IdentAluno.Columns.Cedula,
                                          IdentAluno.Columns.Passaporte,
                                          IdentAluno.Columns.Nib,
                                          IdentAluno.Columns.NumeroProcesso,
                                          IdentAluno.Columns.NumSigo,
                                          IdentAluno.Columns.Iban,
                                          IdentAluno.Columns.Swift_Bic,
                                          IdentAluno.Columns.Email,
                                          IdentAluno.Columns.Email_Pai,
                                          IdentAluno.Columns.Email_Mae
                                          ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(idsAlunosChunck).ExecuteTypedList(Of AlunoFiltradoParaPesquisa))
            Next

            If preencherUtilizadoresAppAluno Then
                ' The service receives the students made distinct by NumeroProcesso. It returns
                ' login e-mails grouped under process numbers, so the loop variable IdAluno holds
                ' a process number, not a student id.
                Dim EmailsAcessos = UtilzadoresService.DaEMailsUtilizadoresDosProcessos(alunos.Distinct(Function(x) x.NumeroProcesso))

                For Each IdAluno As Integer In EmailsAcessos.Keys
                    ' FirstOrDefault attaches the logins only to the first loaded student with
                    ' that process number. Process numbers with no loaded student are ignored.
                    Dim alunoPesquisa = alunos.FirstOrDefault(Function(x) x.NumeroProcesso = IdAluno)

                    If Not IsNothing(alunoPesquisa) Then
                        ' The group is materialised into a List, because EMailsAcessos is typed as
                        ' a List and is enumerated later during the search.
                        Dim tmp As List(Of UtilzadoresService.EmailsEE) = EmailsAcessos(IdAluno).ToList()

                        alunoPesquisa.EMailsAcessos = tmp
                    End If
                Next
            End If

            ' Built after the optional logins are attached, so the dictionary's entries include
            ' them.
            Return alunos.ToDictionary(Function(a) a.Pk_IdentAluno)
        End Function

    End Class

    ''' <summary>
    ''' Plain data holder for a student's year and class placement: the class, its ordinal, the
    ''' enrolment and its situation, level, band and whether the student moved on. DataSituacao is
    ''' kept as text here, while AuxilioPesquisaAluno stores it as a DateTime.
    ''' </summary>
    Public Class AnoTurmaAluno
        Public Property NomeAno As String
        Public Property Turma As String
        Public Property Fk_Turma As Integer
        Public Property NumeroOrdem As Integer
        Public Property DesignacaoNivel As String
        Public Property Fk_Matricula As Integer
        Public Property Fk_SituacaoDaMatricula As Integer
        Public Property DataSituacao As String
        Public Property Fk_Ano As Integer
        Public Property Escalao As String
        Public Property Transitou As Boolean
        Public Property ArtisticoIntegrado As Boolean
        Public Property Fk_AnoNaTurma As Integer
        Public Property AnoNaTurma As String

    End Class

    ''' <summary>
    ''' Private holder for one enrolment's details used during student search: school, class,
    ''' teaching level, enrolment and situation dates, and the situation's abbreviation and
    ''' formatted description.
    ''' </summary>
    Private Class AuxilioPesquisaAluno

        Public Property PK_Matricula As Integer
        Public Property FK_Escola As Integer
        Public Property FK_Turma As Integer
        Public Property FK_NivelEnsino As Integer
        Public Property AnoTurma As String
        Public Property Turma As String
        Public Property AppItem As Integer
        Public Property DataMatricula As DateTime
        Public Property DataSituacao As DateTime
        Public Property AbrevSituacao As String
        Public Property DescricaoSituacaoFormatada As String

    End Class

    ''' <summary>
    ''' Private holder that links a class to its teaching level, school year and year name.
    ''' </summary>
    Private Class TurmaNivelAnoEscolar
        Public Property Fk_Turma As Integer
        Public Property Fk_Nivel As Integer
        Public Property Fk_Ano As Integer
        Public Property NomeAno As String

        ''' <summary>
        ''' Sets all four properties from the arguments, so every instance is created fully
        ''' populated.
        ''' </summary>
        Public Sub New(fk_Turma As Integer, fk_Nivel As Integer, fk_Ano As Integer, nomeAno As String)
            Me.Fk_Turma = fk_Turma
            Me.Fk_Nivel = fk_Nivel
            Me.Fk_Ano = fk_Ano
            Me.NomeAno = nomeAno
        End Sub
    End Class

End Class
End Namespace
