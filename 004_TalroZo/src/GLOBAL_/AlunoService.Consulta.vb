' Helpers for student records. Blocking a student's Consulta access rewrites the student's
' LoginDoAluno row, and unblocking deletes it. Both return a (success, error text) tuple instead
' of throwing, and both write an identification log entry. Name formatting depends on a
' FormatoNomeAluno setting. The lookup functions build dictionaries that link student ids, tax
' numbers (NFiscal) and process numbers, and most of them query the database in batches of ids and
' merge the results into one dictionary.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Text

Namespace GLOBAL_

    Partial Public Class AlunoService

#Region "METODOS UTILIZADOS NO CONSULTA"

        ''' <summary>
        ''' Blocks access without deleting the login row. It loads the LoginDoAluno row for the
        ''' student, sets its login to the process number, and stores a hash of a new random GUID
        ''' that is then thrown away, so no known password matches the stored hash.
        ''' </summary>
        Public Function BloqueiaAcessoAlunoAoConsulta(ByVal FKAluno As Integer, Processo As Integer, user As String, IP As String, idUtilizador As Integer) As Tuple(Of Boolean, String)

            Dim ret As Boolean = False
            Dim err As String = ""

            Try
                Dim log As New InovarDal.DALIDENT.LoginDoAluno(InovarDal.DALIDENT.LoginDoAluno.Columns.Fk_Aluno, FKAluno)
                Dim pass As String = MembershipRolesProfiles.PasswordSecurity.PasswordStorage.CreateHash(Guid.NewGuid().ToString)

                ' Fk_Aluno is set again here, so the row is saved under this student even if the
                ' constructor found no existing record.
                log.Fk_Aluno = FKAluno
                log.Login = CStr(Processo)
                log.SaltedHash = pass
                log.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, IP, MilaLia.Utilizadores.Profiles.Bases.Inovar))

                ret = True

            Catch ex As Exception
                ret = False
                ' err receives the full ex.ToString text, including the stack trace, and the
                ' caller gets (False, that text).
                err = ex.ToString
            End Try

            ' This runs outside the Try, so the "blocked" entry is logged even when the save
            ' failed.
            LogIdentificacao.Log(FKAluno, idUtilizador, IP, {"Bloqueou acesso ao Consulta"}.ToList)

            Return Tuple.Create(ret, err)

        End Function

        ''' <summary>
        ''' Unblocks by deleting every LoginDoAluno row for the student. RegenerarPassw does not
        ''' create a password here; it only changes the text written to the log.
        ''' </summary>
        Public Function DesbloqueiaAcessoAlunoAoConsulta(ByVal FKAluno As Integer, Processo As Integer, user As String, IP As String, idUtilizador As Integer, RegenerarPassw As Boolean) As Tuple(Of Boolean, String)

            Dim ret As Boolean = False
            Dim err As String = ""


            Try
                InovarDal.DALIDENT.DB.Delete().From(InovarDal.DALIDENT.LoginDoAluno.Schema).Where(InovarDal.DALIDENT.LoginDoAluno.Columns.Fk_Aluno).IsEqualTo(FKAluno).Execute()

                ret = True

            Catch ex As Exception
                ret = False
                err = ex.ToString
            End Try

            ' Like the block function, the log entry is written whether or not the delete
            ' succeeded.
            Dim LogDesbloqueia As String = "Desbloqueou acesso ao Consulta"

            If (RegenerarPassw) Then
                LogDesbloqueia = "Regenerou login e password"
            End If

            LogIdentificacao.Log(FKAluno, idUtilizador, IP, {LogDesbloqueia}.ToList)

            Return Tuple.Create(ret, err)

        End Function

#End Region


        Partial Private Class AlunoFiltradoParaPesquisa

            ''' <summary>
            ''' The list is created up front, so callers can add access emails without checking for
            ''' Nothing.
            ''' </summary>
            Public Sub New()
                Me.EMailsAcessos = New List(Of UtilzadoresService.EmailsEE)

            End Sub

            Public Property Pk_IdentAluno As Integer
            Public Property Nome As String
            Public Property Bi As Integer
            Public Property NFiscal As Integer
            Public Property NFiscalPai As Integer
            Public Property NFiscalMae As Integer
            Public Property NArquivoMorto As String
            Public Property Pai As String
            Public Property Mae As String
            Public Property N_Benef As String
            Public Property Cedula As String
            Public Property Passaporte As String
            Public Property Nib As String
            Public Property NumeroProcesso As Integer
            Public Property NumSigo As String
            Public Property Iban As String
            Public Property Swift_Bic As String
            Public Property Email As String
            Public Property Email_Pai As String
            Public Property Email_Mae As String
            Public Property EMailsAcessos As List(Of UtilzadoresService.EmailsEE)

        End Class


        ''' <summary>
        ''' Completo returns the name unchanged and Omitido returns an empty string. Any other
        ''' format goes to UtilService to shorten the name and capitalise it.
        ''' </summary>
        Public Shared Function GetNomeAlunoFormatado(nome As String, formatoNomeAluno As FormatoNomeAluno) As String

            If (formatoNomeAluno = FormatoNomeAluno.Completo) Then
                Return nome
            ElseIf (formatoNomeAluno = FormatoNomeAluno.Omitido) Then
                Return ""
            End If

            Dim s As New UtilService
            Return s.ReduzNomeEColocaPriLetraMaiuscula(nome)


        End Function


        ''' <summary>
        ''' In the dictionary version, Omitido maps each key to a single space, not an empty string.
        ''' Other formats pass all names together, so the shortening can keep names apart from one
        ''' another.
        ''' </summary>
        Public Shared Function GetNomeAlunoFormatado(Of T)(nomes As Dictionary(Of T, String), formatoNomeAluno As FormatoNomeAluno) As Dictionary(Of T, String)

            If (formatoNomeAluno = FormatoNomeAluno.Completo) Then
                Return nomes
            ElseIf (formatoNomeAluno = FormatoNomeAluno.Omitido) Then
                Return nomes.ToDictionary(Function(k) k.Key, Function(v) " ")
            End If

            Dim s As New UtilService
            Return s.ReduzNomesMantendoDiferencasEntreEles(Of T)(nomes)


        End Function


        Public Shared Function GetNifAluno(idAluno As Integer) As String
            Return Db.Select(IdentAluno.Columns.NFiscal).From(IdentAluno.Schema) _
            .Where(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(idAluno).ExecuteScalar(Of String)()

        End Function

        Public Shared Function HashNifs(idsAlunos As List(Of Integer)) As Dictionary(Of Integer, String)


            Dim retorno As New Dictionary(Of Integer, String)

            ' Ids are sent in batches built by GetSplittedList with size 2000, which keeps each IN
            ' clause bounded, and the results of all batches go into one dictionary.
            For Each idss In New UtilService().GetSplittedList(idsAlunos, 2000)

                Dim dt As DataTable = Db.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NFiscal).From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Pk_IdentAluno).In(idss) _
                .ExecuteDataSet().Tables(0)

                For Each row As DataRow In dt.Rows
                    ' The indexer assignment overwrites rather than throws on a repeated key. A
                    ' missing id falls back to key 0 through Try's default.
                    retorno(row.Try(IdentAluno.Columns.Pk_IdentAluno, 0)) = row.Try(IdentAluno.Columns.NFiscal)
                Next

            Next

            Return retorno

        End Function

        Public Shared Function HashNifsProcessos(idsAlunos As List(Of Integer)) As Dictionary(Of Integer, Tuple(Of String, Integer))

            Dim retorno As New Dictionary(Of Integer, Tuple(Of String, Integer))

            For Each idss In New UtilService().GetSplittedList(idsAlunos, 2000)

                Dim dt As DataTable = Db.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NFiscal, IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Pk_IdentAluno).In(idss) _
                .ExecuteDataSet().Tables(0)

                For Each row As DataRow In dt.Rows
                    ' The value pairs the NIF with the process number, which defaults to 0 when
                    ' the column gives no value.
                    retorno(row.Try(IdentAluno.Columns.Pk_IdentAluno, 0)) = Tuple.Create(row.Try(IdentAluno.Columns.NFiscal), row.Try(IdentAluno.Columns.NumeroProcesso, 0))
                Next

            Next

            Return retorno

        End Function

        Public Shared Function HashIdsAlunosByNif(nifsAlunos As List(Of String)) As Dictionary(Of String, Integer)


            Dim retorno As New Dictionary(Of String, Integer)

            For Each nifs In New UtilService().GetSplittedList(nifsAlunos, 2000)

                Dim dt As DataTable = Db.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NFiscal) _
                .From(IdentAluno.Schema).Where(IdentAluno.Columns.NFiscal).In(nifs).ExecuteDataSet().Tables(0)


                For Each row As DataRow In dt.Rows

                    ' The dictionary is keyed by NIF, so if several students share a NIF, the last
                    ' row read wins.
                    retorno(row.Try(IdentAluno.Columns.NFiscal)) = row.Try(IdentAluno.Columns.Pk_IdentAluno, 0)
                Next
            Next

            Return retorno

        End Function


        Public Sub Update_IDIGEFE_Aluno(PKAluno As Integer,
                                            IDIgefeAntigo As String,
                                            IDIgefeNovo As String,
                                            IP As String,
                                            User As String)

            Dim log As New EnsinoBasico.LogService(User, IP)
            ' The log text records both the old and new IGEFE ids so the change can be traced.
            Dim textLog As String = "ALTEROU IDIGEFE DO PK_ALUNO:" & CStr(PKAluno) & " DE:" & IDIgefeAntigo & " PARA:" & IDIgefeNovo & ""

            ' The log is written before the UPDATE, so the entry exists even if the update then
            ' fails.
            log.SetLog("1cc3fc88-e70a-451a-92cf-6444f7c713e6", textLog, Nothing, "")

            Dim comando As String = "UPDATE I_IdentAluno SET ID_IGEFE = @IDIgefeNovo WHERE (PK_IdentAluno = @PKAluno)"

            ' Values are passed as SQL parameters, not joined into the command text.
            SQL.X([Shared].BdItem.I, comando, SQL.Parameter("IDIgefeNovo", IDIgefeNovo), SQL.Parameter("PKAluno", PKAluno))

        End Sub

        ''' <summary>
        ''' Maps process number to student id for every student whose process number is not 0. It
        ''' runs one query without batching, and a repeated process number keeps the last row read.
        ''' </summary>
        Public Shared Function HashIdsAlunosByProcesso() As Dictionary(Of Integer, Integer)

            Dim dt As DataTable = Db.Select(IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Pk_IdentAluno) _
            .From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsNotEqualTo(0).ExecuteDataSet().Tables(0)
            Dim retorno As New Dictionary(Of Integer, Integer)

            For Each row As DataRow In dt.Rows
                retorno(row.Try(IdentAluno.Columns.NumeroProcesso, 0)) = row.Try(IdentAluno.Columns.Pk_IdentAluno, 0)
            Next

            Return retorno

        End Function

    End Class


End Namespace
