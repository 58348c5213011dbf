' Builds and stores audit snapshots of grade records. Each public GravaLog method takes a header
' entity and its collection of per-discipline grade rows. It copies each row into a
' HabilitacoesLogDisciplina holding an ordered list of grade values, then serializes the header
' and that list to JSON with ServiceStack.Text. Both JSON strings and a level id go to the private
' GravaLog overloads. The user/ip overload first merges user and ip into one string, and the other
' overload saves a HabilitacoesLog row on its own connection. No state is kept between calls.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports InovarDal
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALIDENT
Imports SubSonic
Imports ServiceStack.Text
Imports ServiceStack

Public Class HabilitacoesLogService

    ''' <summary>
    ''' Uniform shape for one discipline in DisciplinasJSON. Every level maps its rows into this
    ''' type, so the JSON differs between levels only in how many entries Notas holds. Their meaning
    ''' comes from position, which each caller sets.
    ''' </summary>
    Public Class HabilitacoesLogDisciplina
        Public Sub New(idDisciplina As Integer, nomeDisciplina As String, notas As List(Of HabilitacoesLogNota), modifiedBy As String, modifiedOn As DateTime?)
            Me.IdDisciplina = idDisciplina
            Me.NomeDisciplina = nomeDisciplina
            Me.Notas = notas
            Me.ModifiedBy = modifiedBy
            Me.ModifiedOn = modifiedOn
        End Sub
        Public Property IdDisciplina() As Integer
        Public Property NomeDisciplina() As String
        ''' <summary>
        ''' The New List initializer is overwritten by the constructor, so Notas ends up as exactly
        ''' the list passed in, including Nothing if a caller passes Nothing.
        ''' </summary>
        Public Property Notas() As New List(Of HabilitacoesLogNota)
        Public Property ModifiedBy As String
        Public Property ModifiedOn As DateTime?

        ''' <summary>
        ''' One grade value, kept as a string so numeric and textual grades serialize alike, with an
        ''' optional module label.
        ''' </summary>
        Public Class HabilitacoesLogNota
            Public Sub New(nota As String)
                ' The single-argument form sets Modulo to an empty string, not Nothing. Every
                ' caller here uses this form, so Modulo is always empty in these logs.
                Me.New(nota, "")
            End Sub
            Public Sub New(nota As String, modulo As String)
                Me.Nota = nota
                Me.Modulo = modulo
            End Sub
            Public Property Nota() As String
            Public Property Modulo() As String
        End Class

    End Class

    ''' <summary>
    ''' Level 2. Each discipline yields two Notas in this order: Nota4Ano, then NotaExame. An empty
    ''' collection still writes a log row, with DisciplinasJSON as an empty JSON array.
    ''' </summary>
    Public Shared Sub GravaLog1Ciclo(h As Habilitacoes1Ciclo, hDisciplinas As Habilitacoes1CicloNotaCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As Habilitacoes1CicloNota In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota4Ano),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.NotaExame)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.NomeDisciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        ' h.ToJson serializes the whole header entity as it stands at the moment of the call, so
        ' the log is a snapshot rather than a diff.
        GravaLog(h.Pk_Habilitacoes1Ciclo, 2, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Level 3. Each discipline yields three Notas: Nota5Ano, Nota6Ano, NotaExame.
    ''' </summary>
    Public Shared Sub GravaLog2Ciclo(h As Habilitacoes2Ciclo, hDisciplinas As Habilitacoes2CicloNotaCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As Habilitacoes2CicloNota In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota5Ano),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota6Ano),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.NotaExame)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.NomeDisciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacoes2Ciclo, 3, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Level 4. Each discipline yields four Notas: Nota7Ano, Nota8Ano, Nota9Ano, NotaExame.
    ''' </summary>
    Public Shared Sub GravaLog3Ciclo(h As Habilitacoes3Ciclo, hDisciplinas As Habilitacoes3CicloNotaCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As Habilitacoes3CicloNota In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota7Ano),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota8Ano),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota9Ano),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.NotaExame)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.NomeDisciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacoes3Ciclo, 4, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Level 16. Each discipline yields two Notas, Nota5Ano then Nota6Ano, with no exam entry. CStr
    ''' converts the values into the string form HabilitacoesLogNota requires.
    ''' </summary>
    Public Shared Sub GravaLog2CicloCEF(h As Habilitacoes2CicloCEF, hDisciplinas As Habilitacoes2CicloNotasCEFCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As Habilitacoes2CicloNotasCEF In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.Nota5Ano)),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.Nota6Ano))
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.NomeDisciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacoes2CicloCEF, 16, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Level 17. Each discipline yields three Notas: Nota8Ano, Nota9Ano, NotaExame, each converted
    ''' with CStr.
    ''' </summary>
    Public Shared Sub GravaLog3CicloCEF(h As Habilitacoes3CicloCEF, hDisciplinas As Habilitacoes3CicloNotasCEFCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As Habilitacoes3CicloNotasCEF In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.Nota8Ano)),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.Nota9Ano)),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.NotaExame))
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.NomeDisciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacoes3CicloCEF, 17, h.ToJson, logD.ToJson, user, ip)
    End Sub
    
    ''' <summary>
    ''' The level id comes from h.Fk_NivelEnsino instead of a constant, so one method serves every
    ''' level this record type can carry. The discipline name is read from dd.Disciplina.
    ''' </summary>
    Public Shared Sub GravaLogCEF4_CFC(h As HabilitacoesCEFTipo4eCFC, hDisciplinas As HabilitacoesCEFTipo4eCFCNotaCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As HabilitacoesCEFTipo4eCFCNota In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.NotaExame)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.Disciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_HabilitacoesCEFTipo4eCFC, h.Fk_NivelEnsino, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Also takes its level from h.Fk_NivelEnsino. Each discipline yields Nota11Ano, Nota12Ano and
    ''' NotaExame, converted with CStr.
    ''' </summary>
    Public Shared Sub GravaLogCEFTipo5e6(h As HabilitacoesCEFTipo5e6, hDisciplinas As HabilitacoesCEFTipo5e6NotaCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As HabilitacoesCEFTipo5e6Nota In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.Nota11Ano)),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.Nota12Ano)),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(CStr(dd.NotaExame))
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.NomeDisciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_HabilitacoesCEFTipo5e6, h.Fk_NivelEnsino, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Generic variant: the level comes from the record, and each discipline yields Nota then
    ''' NotaExame.
    ''' </summary>
    Public Shared Sub GravaLogXCiclo(h As Habilitaco, hDisciplinas As HabilitacoesNotaCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As HabilitacoesNota In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.NotaExame)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.Disciplina, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacoes, h.Fk_NivelEnsino, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Level 46. This method takes an already combined userip and calls the five-argument overload
    ''' directly, skipping BuildBySubSonic. The DTO has no ModifiedBy or ModifiedOn, so these are
    ''' logged as an empty string and Nothing.
    ''' </summary>
    Public Shared Sub GravaLogProfissional(h As BriteRix.DAL.Habilitacao, hDisciplinas As List(Of BriteRix.DALDTOs.DTODisciplinasHabilitacoes), userip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As BriteRix.DALDTOs.DTODisciplinasHabilitacoes In hDisciplinas
            ' Notas here are positional as well: the first is ClassificacaoFinal as text, and the
            ' second holds Modulos in the Nota field, not in Modulo.
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.ClassificacaoFinal.ToString),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Modulos)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Pk_Disciplina, dd.NomeExtenso, notas, "", Nothing)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacao, 46, h.ToJson, logD.ToJson, userip)
    End Sub


    ''' <summary>
    ''' Uses the Habilitacoes2Ciclo header and level 3, the same as GravaLog2Ciclo, so both produce
    ''' rows with identical IdHabilitacao and IdNivel for the same record. Only DisciplinasJSON,
    ''' built from HabilitacoesArtistico rows with DisciplinaTexto as the name, differs.
    ''' </summary>
    Public Shared Sub GravaLogArtistico(h As Habilitacoes2Ciclo, hDisciplinas As HabilitacoesArtisticoCollection, user As String, ip As String)
        Dim logD As New List(Of HabilitacoesLogDisciplina)
        For Each dd As HabilitacoesArtistico In hDisciplinas
            Dim notas As List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) = New List(Of HabilitacoesLogDisciplina.HabilitacoesLogNota) From {
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.Nota),
                New HabilitacoesLogDisciplina.HabilitacoesLogNota(dd.NotaExame)
            }
            Dim logDD As New HabilitacoesLogDisciplina(dd.Fk_Disciplina, dd.DisciplinaTexto, notas, dd.ModifiedBy, dd.ModifiedOn)
            logD.Add(logDD)
        Next

        GravaLog(h.Pk_Habilitacoes2Ciclo, 3, h.ToJson, logD.ToJson, user, ip)
    End Sub

    ''' <summary>
    ''' Overload taking user and ip separately; VB chooses between the two GravaLog overloads by
    ''' argument count.
    ''' </summary>
    Private Shared Sub GravaLog(idHabilitacao As Integer, idNivel As Integer, habilitacaoJSON As String, disciplinasJSON As String, user As String, ip As String)
        ' Merges user and ip into the single string the save call expects, passing 250 as the
        ' third argument.
        Dim userip As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
        GravaLog(idHabilitacao, idNivel, habilitacaoJSON, disciplinasJSON, userip)
    End Sub

    Private Shared Sub GravaLog(idHabilitacao As Integer, idNivel As Integer, habilitacaoJSON As String, disciplinasJSON As String, userip As String)

        ' A new log object is built on every call from the four values passed in, so each call
        ' produces its own audit entry.
        Dim log = New HabilitacoesLog()
        log.IdHabilitacao = idHabilitacao
        log.IdNivel = idNivel
        log.HabilitacaoJSON = habilitacaoJSON
        log.DisciplinasJSON = disciplinasJSON

        ' The Using block disposes the connection even if Save throws. The exception is not caught
        ' here, so a failed log write reaches the caller that made the change.
        Using dbIDENT As IDbConnection = DBFactory.OpenDbConnection()
            ' The combined user/ip string is passed to Save along with the entity.
            OrmObjectsExtensions.Save(dbIDENT, log, userip)
        End Using
    End Sub
End Class
