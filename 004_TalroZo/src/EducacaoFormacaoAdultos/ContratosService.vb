' Manages contract clauses kept per enrolment and school. Clauses can be saved, listed, deleted
' and checked for existence by school. They can also be returned as a report table.
' DuplicaClausulas copies every clause of one source enrolment to another enrolment as new rows.
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports SubSonic

Namespace EducacaoFormacaoAdultos
Public Class ContratosService

    ''' <summary>
    ''' An id that matches a row updates that row, and any other id creates a new one. The key
    ''' returned is the saved row's key.
    ''' </summary>
    Public Function GravaRegulamento(idRegulamento As Integer, idMatricula As Integer, idEscola As Integer, clausula As String, titulo As String, descricao As String) As Integer
        Dim oRegulamento As New ContratosEFA(idRegulamento)
        With oRegulamento
            .Fk_Matricula = idMatricula
            .Fk_Escola = idEscola
            .Clausula = clausula
            .Titulo = titulo
            .Descricao = descricao
            .Save()
        End With
        Return oRegulamento.Pk_ContratosEFA
    End Function

    Public Function DaListaRegulamentosEFA(idEscola As Integer, idMatricula As Integer) As ContratosEFACollection
        ' Both school and enrolment must match.
        Return DB.Select.From(ContratosEFA.Schema).Where(ContratosEFA.Columns.Fk_Escola).IsEqualTo(idEscola).And(ContratosEFA.Columns.Fk_Matricula).IsEqualTo(idMatricula).ExecuteAsCollection(Of ContratosEFACollection)

    End Function

    Public Sub ApagaContratosEFA(idRegulamento As Integer)
        ActiveRecord(Of ContratosEFA).Delete(idRegulamento)
    End Sub

    Public Sub DuplicaClausulas(idMatricula As Integer)

        ' The source enrolment is the one on whichever row TOP 1 returns, since no ordering is
        ' applied. An empty table leaves nothing to copy.
        Dim oRegulamento As ContratosEFA = DB.Select("TOP 1 *").From(ContratosEFA.Schema).ExecuteSingle(Of ContratosEFA)
        If oRegulamento Is Nothing Then Exit Sub

        Dim oColRegulamentos = New ContratosEFACollection().Where(ContratosEFA.Columns.Fk_Matricula, SubSonic.Comparison.Equals, oRegulamento.Fk_Matricula).Load()

        Dim oColContratosEFA As New ContratosEFACollection

        For Each i In oColRegulamentos
            ' New records are created here, so the copies get their own keys. Only the enrolment
            ' changes; school, title, clause and description are kept.
            Dim oTemp As New ContratosEFA
            oTemp.Fk_Matricula = idMatricula
            oTemp.Fk_Escola = i.Fk_Escola
            oTemp.Titulo = i.Titulo
            oTemp.Clausula = i.Clausula
            oTemp.Descricao = i.Descricao
            oColContratosEFA.Add(oTemp)
        Next

        oColContratosEFA.BatchSave()

    End Sub

    Public Function VerificaSeExistemRegistos(ByVal idEscola As Integer) As Boolean

        ' Every clause of the school is loaded and then counted, so the result is true when there
        ' is at least one row.
        Dim oColRegEFA = DB.Select().From(ContratosEFA.Schema).Where(ContratosEFA.Columns.Fk_Escola).IsEqualTo(idEscola).ExecuteAsCollection(Of ContratosEFACollection)()

        Return oColRegEFA.Count > 0

    End Function

    Public Function ImprimeRelatorio(idMatricula As Integer) As DataTable

        ' The columns are aliased, so the DataTable has the columns Clausula, Descricao and Titulo
        ' whatever the stored column names are.
        Dim ds = DB.Select(ContratosEFA.Columns.Clausula & " Clausula", ContratosEFA.Columns.Descricao & " Descricao", ContratosEFA.Columns.Titulo & " Titulo").From(ContratosEFA.Schema).Where(ContratosEFA.Columns.Fk_Matricula).IsEqualTo(idMatricula).ExecuteDataSet
        Return ds.Tables(0)

    End Function


End Class
End Namespace
