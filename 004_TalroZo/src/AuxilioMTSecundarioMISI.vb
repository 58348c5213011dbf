' Builds a list of students enrolled in a given school year, together with their secondary
' qualification records, and switches which of a student's qualification records is active.
' GetAlunos reads enrollment rows from one database item. It then uses the resulting student IDs
' to fetch identity and qualification rows from another, and joins them in memory through
' DataTable.Select. AtivaHab works through the data-access collection instead, saving each record
' of a student so that only the chosen one stays flagged active.
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Public Class AuxilioMTSecundarioMISI

    ''' <summary>
    ''' A flat view of one enrollment row that carries its qualification records in habs; the
    ''' constructor starts habs as an empty list so callers can add to it without a null check.
    ''' </summary>
    Public Class Aluno

        Public Property idAluno As Integer
        Public Property processo As String
        Public Property nome As String
        Public Property turma As String
        Public Property cursoTurma As String
        Public Property data As String
        Public Property habs As List(Of habilitacao)

        Public Class habilitacao
            Public Property idHabilitacao As Integer
            Public Property curso As String
            Public Property ativo As Boolean

        End Class

        Sub New()
            habs = New List(Of habilitacao)
        End Sub

    End Class

    Public Shared Function GetAlunos(anoL As Integer) As List(Of Aluno)
        Dim lista As New List(Of Aluno)
        Dim sqlStr As String = "select distinct FK_Aluno, FK_Ano, Designacao, Codigo_Interno, C_Curso.Nome, DataSituacaoDaMatricula from M_Matricula m join M_Turma on" _
                               & " m.fk_turma = PK_Turma join M_OfertaCurricular oc on PK_Turma = oc.FK_Turma join C_MatrizCurricular on oc.FK_MatrizCurricular = PK_MatrizCurricular" _
                               & " join C_Curso on FK_Curso = PK_Curso where AnoLectivo = @anoL and FK_SituacaoDaMatricula = 7 and FK_Ano in (14, 15, 16)"
        Dim dt As DataTable = SQL.Q([Shared].BdItem.V42, sqlStr, SQL.Parameter("anoL", anoL))
        Dim lId As List(Of Integer) = dt.Distinct("FK_Aluno")
        ' With no students the method returns the empty list before building the IN clauses below,
        ' which would otherwise have nothing between the parentheses.
        If lId.Any = False Then Return lista
        ' The IDs are integers taken from the first query, joined with commas into the IN clause
        ' of both following queries.
        sqlStr = "select PK_HabilitacoesSecundario, FK_Aluno, CodigoInternoCurso, NomeCurriculo, Activo from D_HabilitacoesSecundario where FK_Aluno in (" & String.Join(",", lId) & ")"
        Dim dtHabS As DataTable = SQL.Q([Shared].BdItem.V5, sqlStr, SQL.EmptyParam)
        Dim dtAlunos As DataTable = SQL.Q([Shared].BdItem.V5, "select pk_identaluno, numeroprocesso, nome from i_identaluno where pk_identaluno in (" & String.Join(",", lId) & ")", SQL.EmptyParam)
        ' One Aluno is produced per row of the first query, not per distinct student, so a student
        ' whose rows differ in any selected column appears more than once.
        For Each dr As DataRow In dt.Rows
            Dim idAluno As Integer = dr.Try("FK_Aluno", 0)
            Dim anoFreq As Integer = dr.Try("FK_Ano", 0)
            Dim turmaDes As String = dr.Try("Designacao")
            Dim codInt As Integer = dr.Try("Codigo_Interno", 0)
            Dim nomeCurso As String = dr.Try("Nome")
            ' A missing date falls back to 1 January 1900 before it is formatted into data.
            Dim dataSitMat As Date = dr.Try("DataSituacaoDaMatricula", New Date(1900, 1, 1))

            Dim dataAlunos() As DataRow = dtAlunos.Select("PK_Identaluno = " & idAluno)
            Dim a As New Aluno
            a.idAluno = idAluno
            a.processo = dataAlunos.First.Try("numeroprocesso")
            a.nome = dataAlunos.First.Try("nome")
            a.data = dataSitMat.To_ddmmyyyy_ZeroPadded
            ' The query limits FK_Ano to 14, 15 and 16, which map here to the 10th, 11th and 12th
            ' year; for example 15 with designation B gives "11.º B".
            Select Case anoFreq
                Case 14
                    a.turma = "10.º " & turmaDes
                Case 15
                    a.turma = "11.º " & turmaDes
                Case 16
                    a.turma = "12.º " & turmaDes
            End Select
            a.cursoTurma = nomeCurso
            Dim dataHD() As DataRow = dtHabS.Select("FK_Aluno = " & idAluno)
            For Each dr2 As DataRow In dataHD
                Dim hab As New Aluno.habilitacao
                hab.idHabilitacao = dr2.Try(HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario, 0)
                hab.curso = dr2.Try(HabilitacoesSecundario.Columns.NomeCurriculo)
                hab.ativo = dr2.Try(HabilitacoesSecundario.Columns.Activo, False)
                a.habs.Add(hab)
            Next
            lista.Add(a)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Loads every qualification record of the student, sets Activo only on the one whose key
    ''' matches and clears it on the rest, saving each record separately; an ID that does not belong
    ''' to the student leaves all of them inactive.
    ''' </summary>
    Public Shared Sub AtivaHab(idAluno As Integer, idHabilitacaoAAtivar As Integer)
        Dim alHabs As HabilitacoesSecundarioCollection = New HabilitacoesSecundarioCollection().Where(HabilitacoesSecundario.Columns.Fk_Aluno, idAluno).Load()
        For Each h As HabilitacoesSecundario In alHabs
            If h.Pk_HabilitacoesSecundario = idHabilitacaoAAtivar Then
                h.Activo = True
            Else
                h.Activo = False
            End If
            h.Save()
        Next
    End Sub


    ''' <summary>
    ''' Calls the single-student overload for each entry, with the key as student ID and the value
    ''' as the record to activate; unique keys mean one activation per student.
    ''' </summary>
    Public Shared Sub AtivaHab(dic As Dictionary(Of Integer, Integer))
        For Each par In dic
            AtivaHab(par.Key, par.Value)
        Next
    End Sub


End Class
