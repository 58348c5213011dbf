' Keeps per-grade offer flags for the 10th, 11th and 12th years as JSON in the grade record's
' ConfigOferta field. The three LoadConfig overloads resolve step by step: student, discipline and
' type lead to a grade id, and a grade id leads to its JSON. When no grade record exists, or the
' JSON deserializes to Nothing, a default with all three flags on is returned. SaveConfig writes
' one record, and ReplicarConfig copies one config to the matching grades of every student in a
' school year and year level.
Imports InovarDal
Imports SubSonic
Imports ServiceStack.Text
Imports ServiceStack
Imports ServiceStack.DataAnnotations
Imports System.Runtime.Serialization
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.SQL


Public Class ConfigOfertasArticulado
    Public Class Config
        Public Property Oferta10 As Boolean
        Public Property Oferta11 As Boolean
        Public Property Oferta12 As Boolean
        ''' <summary>
        ''' Excluded from serialization, so it is True only on a config built by GetDefault and
        ''' stays False on one read from JSON.
        ''' </summary>
        <IgnoreDataMember, Ignore> Public Property IsNew As Boolean
        <IgnoreDataMember, Ignore> Public Property H As DALIDENT.HabilitacoesSecundarioNota
    End Class

    Public Shared Function LoadConfig(json As String) As Config
        Dim c = json.FromJson(Of Config)
        If c Is Nothing Then
            Return GetDefault()
        Else
            Return c
        End If
    End Function

    Public Shared Function LoadConfig(idAluno As Integer, idDisciplina As Integer, idTipo As Integer) As Config
        ' Takes the first id returned for the student's active qualification.
        Dim hab As Integer = Q(BdItem.Ident, "select " & DALIDENT.HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario & " from " & DALIDENT.Tables.HabilitacoesSecundario & " where " & DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno & " = @idAluno and activo = 1", SQL.Parameter("idAluno", idAluno)).FirstCell(0)
        ' Selects the grade row of that qualification for the given discipline and discipline
        ' type, then resolves its config from the row's id.
        Dim dt = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundarioNota.Columns.Pk_HabilitacoesSecundarioNotas).From(DALIDENT.HabilitacoesSecundarioNota.Schema).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(hab).And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo).ExecuteDataSet().Tables(0)
        Return LoadConfig(dt.FirstCell(0))
    End Function

    Public Shared Function LoadConfig(idHabNota As Integer) As Config
        Dim hab As New DALIDENT.HabilitacoesSecundarioNota(idHabNota)
        ' A record loaded with an id that matches no row stays new, so it has no stored JSON to
        ' read.
        If hab.IsNew Then
            Return GetDefault()
        Else
            Return LoadConfig(hab.ConfigOferta)
        End If
    End Function
    Private Shared Function GetDefault() As Config
        Return New Config With {.Oferta10 = True, .Oferta11 = True, .Oferta12 = True, .IsNew = True}
    End Function

    ''' <summary>
    ''' Replaces the whole stored JSON with the serialized flags; IsNew and H are not written.
    ''' </summary>
    Public Shared Sub SaveConfig(idHabNota As Integer, c As Config)
        Dim hab As New DALIDENT.HabilitacoesSecundarioNota(idHabNota)
        hab.ConfigOferta = c.ToJson()
        hab.Save()
    End Sub

    Public Shared Sub ReplicarConfig(anoLetivo As Integer, ano As Integer, idHabNota As Integer, config As Config)
        ' Collects every student enrolled in the given school year and year level, across all
        ' classes.
        Dim alunos = Q(BdItem.EnsinoBasico, "select distinct fk_aluno from m_turma join m_matricula on pk_turma = fk_turma where anolectivo = @anoLetivo and fk_ano = @ano",
                          SQL.Parameter("anoLetivo", anoLetivo),
                          SQL.Parameter("ano", ano)).Distinct(Of Integer)

        ' The template grade record supplies only the discipline and discipline type to match on.
        Dim nota = New DALIDENT.HabilitacoesSecundarioNota(idHabNota)

        ' The join applies no activo filter, so grade rows of every qualification of those
        ' students are matched.
        Dim coll = DALIDENT.DB.Select().From(DALIDENT.Tables.HabilitacoesSecundario) _
            .InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
            .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(alunos) _
            .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(nota.Fk_Disciplina) _
            .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina).IsEqualTo(nota.Fk_TipoDisciplina) _
            .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)()

        For Each n As DALIDENT.HabilitacoesSecundarioNota In coll
            nota = n
            ' The same config is serialized and saved once per matched row, overwriting each row's
            ' previous JSON.
            nota.ConfigOferta = config.ToJson()
            nota.Save()
        Next
    End Sub
End Class
