' Builds a one-row DataTable of one student's identification data for a given school year.
' Identity fields come from IdentAluno. Parish and municipality come from a join query on the MISI
' tables, and the postal code comes through ServicoUtil. The escalão comes from the student's
' enrolment in that year. Every column is a string, and any value the sources lack stays empty,
' while the document label falls back to the B.I. text.
Imports BriteRix.DAL
Imports System.Data.SqlClient
Imports BriteRix.DAL.DALPEDAGOGICO
Imports BriteRix.DAL.DALFINANCEIRO
Imports BriteRix.DAL.DALESTABELECIMENTO
Imports BriteRix.DALIDENT
Imports BriteRix.DAL.DALREGIME
Imports BriteRix.DAL.DALDISCIPLINAS
Imports BriteRix.DAL.DALSISTEMA
Imports BriteRix.DAL.DALALUNOS
Imports BriteRix.DAL.DALREGIMEPRESENCIAL
Imports BriteRix.DAL.DALOCORRENCIAS
Imports BriteRix.DAL.DALESTAGIO
Imports BriteRix.DAL.DALCTEF
Imports BriteRix.DAL.DALUTILIZADOR
Imports BriteRix.DAL.DALGestaoEscalao
Imports BriteRix.DAL.DALALIMENTACAO
Imports BriteRix.DAL.SOCIOECONOMICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace DAL
Partial Public Class ImpressoesService

    'MAPA 114 - INPP
    Public Function ImprimirMapa114(ByVal IDAluno As Integer, ByVal AnoLetivo As Integer) As DataTable
        ' The columns are declared in the same order as the values passed to Rows.Add at the end,
        ' because that call fills the row by position.
        Dim result As New DataTable

        result.Columns.Add("Nome", GetType(String))
        result.Columns.Add("BI", GetType(String))
        result.Columns.Add("DataNascimento", GetType(String))
        result.Columns.Add("Morada", GetType(String))
        result.Columns.Add("Freguesia", GetType(String))
        result.Columns.Add("Concelho", GetType(String))
        result.Columns.Add("CodigoPostal", GetType(String))
        result.Columns.Add("Escalao", GetType(String))
        result.Columns.Add("TipoDocIdent", GetType(String))

        result.AcceptChanges()

        Dim ServicoIDENT As New IdentAluno(IDAluno)

        Dim Nome As String = ""
        Dim BI As String = ""
        ' This default label is replaced only when the identity record's document type id equals
        ' 5.
        Dim TipoDocIdent As String = "B.I. n.º"
        Dim DataNascimento As String = ""
        Dim Morada As String = ""
        Dim Concelho As String = ""
        Dim Freguesia As String = ""
        Dim CodigoPostal As String = ""

        Dim Escalao As String

        '----------------------------------

        'Freguesia, Concelho Residência
        If (ServicoIDENT.Id_Freguesia_ResidenciaHasValue) Then
            Dim strComando = "SELECT " & FreguesiasMISI.FreguesiaColumn.QualifiedName & ", " & ConcelhosMISI.ConcelhoColumn.QualifiedName & " "
            strComando += "FROM " & Tables.FreguesiasMISI & " INNER JOIN "
            ' A parish is matched to its municipality when the first four characters of the parish
            ' code equal the municipality code.
            strComando += " " & Tables.ConcelhosMISI & " ON LEFT(" & FreguesiasMISI.CodFregColumn.QualifiedName & ", 4) = " & ConcelhosMISI.CodConcColumn.QualifiedName & " "
            ' The student's residence parish key is inserted into the SQL text as a literal.
            strComando += "WHERE (" & FreguesiasMISI.Pk_FreguesiasMISIColumn.QualifiedName & " = " & ServicoIDENT.Id_Freguesia_Residencia & ") "

            'Cria dataset
            Dim dsDados As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strComando)


            ' If the query returns several rows, the last one wins. If it returns none, both
            ' fields stay empty.
            For Each linha As DataRow In dsDados.Tables(0).Rows
                Freguesia = linha.Try("Freguesia", "")
                Concelho = linha.Try("Concelho", "")
            Next
        End If


        'Código Postal
        If (ServicoIDENT.Id_Codigo_PostalHasValue) Then
            ' Each "#" in the postal code text becomes a space before printing.
            CodigoPostal = Replace(ServicoUtil.DaDadosCodigoPostal(ServicoIDENT.Id_Codigo_Postal), "#", " ")
        End If

        'Data de Nascimento
        If (ServicoIDENT.NascimentoHasValue) Then
            ' ToShortDateString follows the current culture, so the printed date format depends on
            ' the thread's culture settings.
            DataNascimento = ServicoIDENT.Nascimento.ToShortDateString
        End If

        If (Not ServicoIDENT.Nome Is Nothing) Then Nome = ServicoIDENT.Nome

        ' The BI column takes its number from OutroDocIdent, and TipoDocIdent carries the matching
        ' label.
        If (Not ServicoIDENT.OutroDocIdent Is Nothing) Then BI = ServicoIDENT.OutroDocIdent

        If (ServicoIDENT.Id_TipoDocIdentHasValue AndAlso ServicoIDENT.Id_TipoDocIdent = 5) Then
            TipoDocIdent = "C.C. n.º"
        End If


        If (Not ServicoIDENT.Residencia Is Nothing) Then Morada = ServicoIDENT.Residencia

        Escalao = ""

        Dim IDMatricula As Integer = ServicoMatricula.DaIDMatriculaAlunoAnoLectivo(IDAluno, AnoLetivo, True)

        ' A zero id is treated as no enrolment for that year, which leaves the escalão empty.
        If (IDMatricula <> 0) Then
            Dim ServicoMatricula As New Matricula(IDMatricula)

            ' The escalão is copied only when the enrolment field is not DBNull.
            If (Not (ServicoMatricula.EscalaoAse Is DBNull.Value)) Then
                Escalao = ServicoMatricula.EscalaoAse
            End If
        End If

        '----------------------------------


        result.Rows.Add(Nome, BI, DataNascimento, Morada, Freguesia, Concelho, CodigoPostal, Escalao, TipoDocIdent)

        ' The table holds exactly one row, even when the student has no identity data.
        Return result
    End Function

End Class
End Namespace
