' Assigns internal numbers to students for a school year, built as prefix, four-character school
' code and a zero-padded sequence, eight characters in all when the parts fit. Per-type settings
' live in one serialized list per year: GetOrCreate reads it or seeds it from the previous year,
' SaveConfiguracao updates it and SaveLog records changed fields. AtribuirNumerosInternos and
' GetNextInternalNumber both start from the highest stored code for that prefix, school code and
' year, read from the professional or the basic-education tables depending on the type, plus one.
Imports ENSINO = InovarDal.DALENSINOBASICO
Imports System.Linq
Imports MilaLia.Core.Extensions.Enums
Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.StringExt

''' <summary>
''' Settings for one numbering type and year; the year's stored list keeps one per Tipo.
''' </summary>
Public Class AtribuirNumeroInternoModel
    Public Property Tipo As AtribuirNumeroInternoTipo
    Public Property Prefixo As Integer
    Public Property CodigoEscola As String
    Public Property AnoLetivo As Integer

    ''' <summary>
    ''' Returns an empty list when valid; a zero prefix, or a school code that is Nothing or not
    ''' exactly four characters, each add a message. Tipo and AnoLetivo are not checked.
    ''' </summary>
    Public Function GetErrors() As List(Of String)
        Dim errors As New List(Of String)
        If Me.Prefixo = 0 Then errors.Add("Prefixo inválido.")
        If Me.CodigoEscola Is Nothing OrElse Me.CodigoEscola.Length <> 4 Then errors.Add("Código da escola inválido.")
        Return errors
    End Function

End Class

Public Class AtribuirNumeroInternoService

    ''' <summary>
    ''' Total length of a full internal number; the school code takes 4 of these 8 characters and
    ''' the prefix and sequence share the rest.
    ''' </summary>
    Public Shared ReadOnly NumeroMaximoCaracteres_NumeroInterno As Integer = 8
    Public Shared ReadOnly NumeroMaximoCaracteres_CodigoEscola As Integer = 4

    ''' <summary>
    ''' Writes a permanent log entry formatted as Tipo::AnoLetivo::differences, but only when
    ''' GetLogDiffs finds a changed field; both models are read, so neither may be Nothing.
    ''' </summary>
    Public Shared Sub SaveLog(model As AtribuirNumeroInternoModel, modelAntigo As AtribuirNumeroInternoModel, user As String, ip As String)
        Dim logDiffs As String = GetLogDiffs(model, modelAntigo)
        If Not String.IsNullOrWhiteSpace(logDiffs) Then
            InovarDal.DataAcessFactorys.LogPermanenteFactory.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250), $"{model.Tipo}::{model.AnoLetivo}::{logDiffs}", "ATRIBUIR#NUMERO#INTERNO#CONFIGURACAO")
        End If
    End Sub

    ''' <summary>
    ''' Returns the stored settings for this type and year, or creates them, copying Prefixo and
    ''' CodigoEscola from the previous year's entry of the same type when there is one. The list is
    ''' saved at once so later calls and SaveConfiguracao find the entry. E.g. nothing stored for
    ''' year N, but year N-1 holds prefix 1 and code 1234: the new entry gets those values.
    ''' </summary>
    Public Shared Function GetOrCreate(tipo As AtribuirNumeroInternoTipo, anoLetivo As Integer) As AtribuirNumeroInternoModel
        Dim key As String = GetKey(anoLetivo)
        Dim models As List(Of AtribuirNumeroInternoModel) = InovarDal.Utils.NewModelPersistence.DeSerializeModel(Of List(Of AtribuirNumeroInternoModel))(key)
        If models Is Nothing Then models = New List(Of AtribuirNumeroInternoModel)
        Dim model As AtribuirNumeroInternoModel = GetModel(models, tipo)
        If model IsNot Nothing Then Return model
        model = New AtribuirNumeroInternoModel With {.Tipo = tipo, .AnoLetivo = anoLetivo}
        'VERIFICAR SE EXISTE ALGUM NUMERO INTERNO DO ANO ANTERIOR
        Dim modelsAnoAnterior As List(Of AtribuirNumeroInternoModel) = InovarDal.Utils.NewModelPersistence.DeSerializeModel(Of List(Of AtribuirNumeroInternoModel))(GetKey(anoLetivo - 1))
        If modelsAnoAnterior Is Nothing Then modelsAnoAnterior = New List(Of AtribuirNumeroInternoModel)
        Dim modelAnoAnterior As AtribuirNumeroInternoModel = GetModel(modelsAnoAnterior, tipo)
        If modelAnoAnterior IsNot Nothing Then
            model.Prefixo = modelAnoAnterior.Prefixo
            model.CodigoEscola = modelAnoAnterior.CodigoEscola
        End If
        models.Add(model)
        InovarDal.Utils.NewModelPersistence.SerializeModel(Of List(Of AtribuirNumeroInternoModel))(models, key)
        Return model
    End Function

    ''' <summary>
    ''' Copies only Prefixo and CodigoEscola onto the entry of the same Tipo already stored for the
    ''' year; if GetOrCreate has not added that entry, nothing is written.
    ''' </summary>
    Public Shared Sub SaveConfiguracao(model As AtribuirNumeroInternoModel, anoLetivo As Integer)
        Dim key As String = GetKey(anoLetivo)
        Dim models As List(Of AtribuirNumeroInternoModel) = InovarDal.Utils.NewModelPersistence.DeSerializeModel(Of List(Of AtribuirNumeroInternoModel))(key)
        Dim savedModel As AtribuirNumeroInternoModel = GetModel(models, model.Tipo)
        If savedModel Is Nothing Then Exit Sub
        savedModel.Prefixo = model.Prefixo
        savedModel.CodigoEscola = model.CodigoEscola
        InovarDal.Utils.NewModelPersistence.SerializeModel(Of List(Of AtribuirNumeroInternoModel))(models, key)
    End Sub

    ''' <summary>
    ''' Reads the next sequence number once, then gives consecutive numbers to the ids in list order
    ''' and saves each through the service for the type, returning one log record per student saved.
    ''' </summary>
    Public Shared Function AtribuirNumerosInternos(tipo As AtribuirNumeroInternoTipo, prefixo As String, codigoEscola As String, anoLetivo As Integer, idsAlunos As List(Of Integer), user As String, ip As String, utilizadorLogProfissional As String) As List(Of LogAlunoNumeroInterno)
        Dim _enesService As New EnsinoSecundario.ExamesSecundarioService
        Dim enesProfissionalService As New BriteRix.DAL.ENESService
        Dim logs As New List(Of LogAlunoNumeroInterno)
        If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then Return logs
        Dim dictAlunos As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(idsAlunos)
        Dim numero As Integer = GetNextInternalNumber_Internal(prefixo, codigoEscola, anoLetivo, tipo)
        For Each id As Integer In idsAlunos
            ' E.g. prefix 1, code 1234 and number 8 pad to width 3, giving 11234008.
            Dim numeroInternoFormatted As String = $"{prefixo}{codigoEscola}{GetInternalNumberFormatted(numero, prefixo.Length)}"
            ' The counter advances before the lookup, so an id missing from the identity
            ' dictionary still uses up a number and leaves a gap.
            numero += 1
            If Not dictAlunos.ContainsKey(id) Then Continue For
            Dim ident As InovarDal.DALIDENT.IdentAluno = dictAlunos(id)
            ' Professional numbers go through the BriteRix tables and the professional log user;
            ' other types use the basic-education tables with user and ip.
            If tipo = AtribuirNumeroInternoTipo.Profissional Then
                Dim _lENEAluno As New BriteRix.DAL.NumeroInternoENE
                _lENEAluno.Fk_Aluno = id
                _lENEAluno.AnoLectivo = anoLetivo
                _lENEAluno.Codigo = numeroInternoFormatted
                enesProfissionalService.GuardaNInterno(_lENEAluno, utilizadorLogProfissional)
            Else
                Dim _lENEAluno As New InovarDal.DALENSINOBASICO.NumeroInternoENE
                _lENEAluno.Fk_Aluno = id
                _lENEAluno.AnoLectivo = anoLetivo
                _lENEAluno.Codigo = numeroInternoFormatted
                _enesService.GuardaNInterno(_lENEAluno, user, ip)
            End If
            logs.Add(New LogAlunoNumeroInterno(id, ident.NumeroProcesso, ident.Nome, numeroInternoFormatted))
        Next
        Return logs
    End Function

    ''' <summary>
    ''' Returns only the padded sequence part, without prefix or school code.
    ''' </summary>
    Public Shared Function GetNextInternalNumber(tipo As AtribuirNumeroInternoTipo, prefixo As String, codigoEscola As String, anoLetivo As Integer) As String
        Dim numero As Integer = GetNextInternalNumber_Internal(prefixo, codigoEscola, anoLetivo, tipo)
        Return GetInternalNumberFormatted(numero, prefixo.Length)
    End Function

    ''' <summary>
    ''' Fk_Ano values that limit the basic-education query per type; Profissional gets Nothing
    ''' because its query does not filter by them, and an unlisted type gets an empty list.
    ''' </summary>
    Private Shared Function GetAnos(tipo As AtribuirNumeroInternoTipo) As List(Of Integer)
        Dim anos As New List(Of Integer)
        Select Case tipo
            Case AtribuirNumeroInternoTipo.QuartoSextoAnos
                anos.AddRange({8, 10})
            Case AtribuirNumeroInternoTipo.NonoAno
                anos.AddRange({13})
            Case AtribuirNumeroInternoTipo.Secundario
                anos.AddRange({14, 15, 16})
            Case AtribuirNumeroInternoTipo.Profissional
                anos = Nothing
        End Select
        Return anos
    End Function

    ''' <summary>
    ''' Finds the largest code, cast to an integer, that starts with prefix plus school code and
    ''' belongs to a student enrolled in a class of that year, then takes its sequence part and adds
    ''' one. Both branches require the number and the class to share the year.
    ''' </summary>
    Private Shared Function GetNextInternalNumber_Internal(prefixo As String, codigoEscola As String, anoLetivo As Integer, tipo As AtribuirNumeroInternoTipo) As Integer
        Dim anos As List(Of Integer) = GetAnos(tipo)
        Dim max As Integer = 0
        Dim where As String = prefixo & codigoEscola & "%"
        If tipo = AtribuirNumeroInternoTipo.Profissional Then
            max = DB.Select("MAX(CAST(ISNULL(" & NumeroInternoENE.Columns.Codigo & ", '0') AS INT))").From(NumeroInternoENE.Schema) _
                                .InnerJoin(Matricula.Fk_AlunoColumn, NumeroInternoENE.Fk_AlunoColumn) _
                                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                .And(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                .And(NumeroInternoENE.Columns.Codigo).Like(where) _
                                .ExecuteScalar(Of Integer)
        Else
            max = ENSINO.DB.Select("MAX(CAST(ISNULL(" & ENSINO.NumeroInternoENE.Columns.Codigo & ", '0') AS INT))").From(ENSINO.NumeroInternoENE.Schema) _
                                 .InnerJoin(ENSINO.Matricula.Fk_AlunoColumn, ENSINO.NumeroInternoENE.Fk_AlunoColumn) _
                                 .InnerJoin(ENSINO.Turma.Pk_TurmaColumn, ENSINO.Matricula.Fk_TurmaColumn) _
                                 .Where(ENSINO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                 .And(ENSINO.NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                 .And(ENSINO.Turma.Columns.Fk_Ano).In(anos) _
                                 .And(ENSINO.NumeroInternoENE.Columns.Codigo).Like(where) _
                                 .ExecuteScalar(Of Integer)
        End If

        ' A max of 0 means no code matched, so numbering starts at 1.
        If max = 0 Then Return 1
        Dim strNumero As String = max.ToString
        Try
            ' Keeps the digits after the prefix and school code of the highest code and adds 1. E.g. a
            ' max of 11234007 with prefix "1" and code "1234" gives "007", so the next number is 8. A
            ' max shorter than prefix and code makes Substring throw, and numbering restarts at 1.
            Return New GLOBAL_.UtilService().CInteger(strNumero.Substring(prefixo.Length + codigoEscola.Length), 0) + 1
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Width left for the sequence: 8 minus 4 for the school code minus the prefix length, e.g. 3
    ''' for a one-character prefix and 2 for a two-character one.
    ''' </summary>
    Public Shared Function GetMaxLengthProximoNumeroInterno(prefixoLength As Integer) As Integer
        Return NumeroMaximoCaracteres_NumeroInterno - (NumeroMaximoCaracteres_CodigoEscola + prefixoLength)
    End Function

    ''' <summary>
    ''' PadLeft never truncates, so a number wider than the width, e.g. 1000 with width 3, comes out
    ''' longer than the eight-character total.
    ''' </summary>
    Private Shared Function GetInternalNumberFormatted(internalNumber As Integer, prefixoLength As Integer) As String
        Return internalNumber.ToString.PadLeft(GetMaxLengthProximoNumeroInterno(prefixoLength), "0")
    End Function

    ''' <summary>
    ''' Lists each changed field as old » new, joined by " || ", e.g. "Prefixo: 1 » 2"; an empty
    ''' string means no change, and SaveLog then writes nothing.
    ''' </summary>
    Private Shared Function GetLogDiffs(model As AtribuirNumeroInternoModel, modelAntigo As AtribuirNumeroInternoModel) As String
        Dim diffs As New List(Of String)
        If model.Tipo <> modelAntigo.Tipo Then diffs.Add("Tipo: {0} » {1}".FormatWith(modelAntigo.Tipo, model.Tipo))
        If model.Prefixo <> modelAntigo.Prefixo Then diffs.Add("Prefixo: {0} » {1}".FormatWith(modelAntigo.Prefixo, model.Prefixo))
        If model.CodigoEscola <> modelAntigo.CodigoEscola Then diffs.Add("CodigoEscola: {0} » {1}".FormatWith(modelAntigo.CodigoEscola, model.CodigoEscola))
        Return String.Join(" || ", diffs)
    End Function

    ''' <summary>
    ''' First entry with the given type, or Nothing; the list itself must not be Nothing.
    ''' </summary>
    Private Shared Function GetModel(ByRef models As List(Of AtribuirNumeroInternoModel), tipo As AtribuirNumeroInternoTipo) As AtribuirNumeroInternoModel
        Return models.FirstOrDefault(Function(x) x.Tipo = tipo)
    End Function

    ''' <summary>
    ''' One stored list per school year, keyed by the year after a fixed prefix.
    ''' </summary>
    Private Shared Function GetKey(anoLetivo As Integer) As String
        Return $"AtribuirNumeroInterno#{anoLetivo}"
    End Function

    ''' <summary>
    ''' Result row for one student who received a number, from which GetMessage builds its text.
    ''' </summary>
    Public Class LogAlunoNumeroInterno
        Public Property IdAluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property NomeAluno As String
        Public Property NumeroInterno As String

        Public Sub New(idAluno As Integer, numeroProcesso As Integer, nomeAluno As String, numeroInterno As String)
            Me.IdAluno = idAluno
            Me.NumeroProcesso = numeroProcesso
            Me.NomeAluno = nomeAluno
            Me.NumeroInterno = numeroInterno
        End Sub

        Public Function GetMessage() As String
            Return $"» Foi atribuído ao aluno {Me.NomeAluno}({Me.NumeroProcesso}) o número interno {Me.NumeroInterno}"
        End Function
    End Class
End Class
