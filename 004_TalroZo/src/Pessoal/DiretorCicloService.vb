' Reads and writes cycle directors and the teachers assigned to them, using SubSonic queries that
' join the DiretorCiclo, DiretorCicloDocente and Pessoal tables. GetDiretoresCiclo loads all
' directors ordered by name and passes their keys to the list overload of
' GetDocentesDoDiretorCiclo, which fetches all their teachers in one query and groups them by
' director key. The other lookups filter on the director's person key (DiretorCiclo.Fk_Pessoal) to
' return that director's teachers, their CF values, or every assigned teacher key.
' SaveDiretorCiclo stores the director before its teacher rows so they can point at it, and both
' delete methods write a log entry through TabelasGeraisService before removing the row.
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALPESSOAL

Namespace Pessoal
    Public Class DiretorCicloService

        Public Function GetDocentesDoDiretorCiclo(LPKs As List(Of Integer)) As Dictionary(Of Integer, List(Of DTODiretorCicloDocente))
            Dim ret As Dictionary(Of Integer, List(Of DTODiretorCicloDocente))
            ret = New Dictionary(Of Integer, List(Of DTODiretorCicloDocente))

            ' An empty key list returns an empty dictionary at once, without running the IN query.
            If LPKs.Count = 0 Then Return ret

            'Carregar Docentes do Diretor de Ciclo
            Dim ds As DataSet = DB.Select(
                DALPESSOAL.DiretorCicloDocente.Columns.Pk_DiretorCicloDocente,
                DALPESSOAL.DiretorCicloDocente.Columns.Fk_DiretorCiclo,
                DALPESSOAL.DiretorCicloDocente.Columns.Fk_PessoalDocente,
                DALPESSOAL.Pessoal.Columns.Numproc,
                DALPESSOAL.Pessoal.Columns.Nome).
                From(DALPESSOAL.DiretorCicloDocente.Schema).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.DiretorCicloDocente.Fk_PessoalDocenteColumn).
                Where(DALPESSOAL.DiretorCicloDocente.Columns.Fk_DiretorCiclo).In(LPKs).
                OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).
                ExecuteDataSet

            Dim DistinctKeys As List(Of Integer)
            ' Only director keys that actually have teacher rows come back, so a director with no
            ' teachers gets no dictionary entry; GetDiretoresCiclo covers that with its
            ' ContainsKey check.
            DistinctKeys = DataTables.Distinct(ds.Tables(0), "Fk_DiretorCiclo").ToList

            For i = 0 To DistinctKeys.Count - 1
                Dim ListaDocentes As List(Of DTODiretorCicloDocente)
                ListaDocentes = New List(Of DTODiretorCicloDocente)

                Dim rowsRows() As DataRow
                ' The filter expression is built from the integer key, e.g. key 7 gives
                ' "Fk_DiretorCiclo = 7", picking that director's rows out of the single result
                ' table.
                rowsRows = ds.Tables(0).Select("Fk_DiretorCiclo = " & DistinctKeys(i) & "")

                For Each row As DataRow In rowsRows
                    ListaDocentes.Add(New DTODiretorCicloDocente(row.Try("Pk_DiretorCicloDocente", 0),
                                                                 row.Try("Fk_PessoalDocente", 0),
                                                                 row.Try("NUMPROC", 0),
                                                                 row.Try("Nome", "")))
                Next

                ' Each key appears once in DistinctKeys, so Add never meets a duplicate key here.
                ret.Add(DistinctKeys(i), ListaDocentes)
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Unlike the list overload, this one filters by the director's person key through the
        ''' DiretorCiclo join. If that person has several director rows, their teachers all come
        ''' back in one list ordered by name.
        ''' </summary>
        Public Function GetDocentesDoDiretorCiclo(FKPessoal As Integer) As List(Of DTODiretorCicloDocente)
            Dim ret As List(Of DTODiretorCicloDocente)
            ret = New List(Of DTODiretorCicloDocente)

            Dim ds As DataSet = DB.Select(
                DALPESSOAL.DiretorCicloDocente.Columns.Pk_DiretorCicloDocente,
                DALPESSOAL.DiretorCicloDocente.Columns.Fk_PessoalDocente,
                DALPESSOAL.Pessoal.Columns.Numproc,
                DALPESSOAL.Pessoal.Columns.Nome).
                From(DALPESSOAL.DiretorCicloDocente.Schema).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.DiretorCicloDocente.Fk_PessoalDocenteColumn).
                InnerJoin(DALPESSOAL.DiretorCiclo.Pk_DiretorCicloColumn, DALPESSOAL.DiretorCicloDocente.Fk_DiretorCicloColumn).
                Where(DALPESSOAL.DiretorCiclo.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).
                OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).
                ExecuteDataSet

            For Each row As DataRow In ds.Tables(0).Rows
                ret.Add(New DTODiretorCicloDocente(row.Try("Pk_DiretorCicloDocente", 0),
                                                     row.Try("Fk_PessoalDocente", 0),
                                                     row.Try("NUMPROC", 0),
                                                     row.Try("Nome", "")))
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Uses the same joins as the person-key overload but reads only the CF column and applies
        ''' no ordering. A teacher linked more than once to that person's director rows appears more
        ''' than once.
        ''' </summary>
        Public Function GetNIFDocentesDoDiretorCiclo(FKPessoal As Integer) As List(Of String)
            Dim ret As List(Of String)
            ret = New List(Of String)

            Dim ds As DataSet = DB.Select(
                DALPESSOAL.Pessoal.Columns.Cf).
                From(DALPESSOAL.DiretorCicloDocente.Schema).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.DiretorCicloDocente.Fk_PessoalDocenteColumn).
                InnerJoin(DALPESSOAL.DiretorCiclo.Pk_DiretorCicloColumn, DALPESSOAL.DiretorCicloDocente.Fk_DiretorCicloColumn).
                Where(DALPESSOAL.DiretorCiclo.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).
                ExecuteDataSet

            For Each row As DataRow In ds.Tables(0).Rows
                ret.Add(row.Try("CF", ""))
            Next

            Return ret
        End Function

        ''' <summary>
        ''' The inner join keeps only assignments whose director row exists, and no distinct is
        ''' applied, so a teacher assigned to two directors appears twice in the list.
        ''' </summary>
        Public Function GetDocentesJaAssociados() As List(Of Integer)
            Dim ret As List(Of Integer)
            ret = New List(Of Integer)

            Dim ds As DataSet = DB.Select(
                DALPESSOAL.DiretorCicloDocente.Columns.Fk_PessoalDocente).
                From(DALPESSOAL.DiretorCicloDocente.Schema).
                InnerJoin(DALPESSOAL.DiretorCiclo.Pk_DiretorCicloColumn, DALPESSOAL.DiretorCicloDocente.Fk_DiretorCicloColumn).
                ExecuteDataSet

            For Each row As DataRow In ds.Tables(0).Rows
                ret.Add(row.Try("Fk_PessoalDocente", 0))
            Next

            Return ret
        End Function

        Public Function GetDiretoresCiclo() As List(Of DTODiretorCiclo)
            Dim ret As List(Of DTODiretorCiclo)
            ret = New List(Of DTODiretorCiclo)

            Dim ds As DataSet = DB.Select(
                DALPESSOAL.DiretorCiclo.Columns.Pk_DiretorCiclo,
                DALPESSOAL.DiretorCiclo.Columns.Fk_Pessoal,
                DALPESSOAL.Pessoal.Columns.Nome).
                From(DALPESSOAL.DiretorCiclo.Schema).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.DiretorCiclo.Fk_PessoalColumn).
                OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).
                ExecuteDataSet

            Dim ListOfItems As Dictionary(Of Integer, List(Of DTODiretorCicloDocente))
            ' One batched query loads every director's teachers instead of one query per director.
            ListOfItems = GetDocentesDoDiretorCiclo(DataTables.Distinct(ds.Tables(0), "Pk_DiretorCiclo").ToList)

            For Each row As DataRow In ds.Tables(0).Rows
                Dim PK As Integer = row.Try("Pk_DiretorCiclo", 0)
                Dim LDoc As List(Of DTODiretorCicloDocente)

                LDoc = New List(Of DTODiretorCicloDocente)
                ' Directors absent from the dictionary keep the empty list, so each DTO gets a
                ' non-null teacher list.
                If ListOfItems.ContainsKey(PK) Then LDoc = ListOfItems.Item(PK)
                ret.Add(New DTODiretorCiclo(PK, row.Try("Fk_Pessoal", 0), row.Try("Nome", ""), LDoc))
            Next

            Return ret
        End Function

        Public Sub SaveDiretorCiclo(dto As DTODiretorCiclo, UtilizadorLOG As String)
            Dim R As DALPESSOAL.DiretorCiclo
            R = New DALPESSOAL.DiretorCiclo(dto._PKDiretorCiclo)
            R.Fk_Pessoal = dto._FKPessoal
            ' The director is saved first so its key can be copied into each teacher row below.
            R.Save(UtilizadorLOG)

            ' Only teachers present in the list are saved. Assignments dropped from the list are
            ' not removed here; DeleteDiretorCicloDocente does that separately.
            For Each i In dto._ListaDocentes
                Dim rDC As DALPESSOAL.DiretorCicloDocente
                rDC = New DALPESSOAL.DiretorCicloDocente(i._PKDiretorCicloDocente)
                ' The key is read from R after its Save rather than from the DTO.
                rDC.Fk_DiretorCiclo = R.Pk_DiretorCiclo
                rDC.Fk_PessoalDocente = i._FKPessoalDocente
                rDC.Save(UtilizadorLOG)
            Next
        End Sub

        Public Sub DeleteDiretorCiclo(PK As Integer, Nome As String, UtilizadorLOG As String)
            ' A zero key means there is no stored record, so the method neither logs nor deletes.
            If PK = 0 Then Exit Sub

            Dim BDpers As TabelasGeraisService = New TabelasGeraisService
            ' The log entry is written before the delete, under the current year, with the fourth
            ' argument left out.
            BDpers.SaveRegistoLOG(Date.Now.Year, "APAGOU DIRETOR CICLO", "Apagou PK:" & PK & ", Nome:" & Nome & "", , UtilizadorLOG)

            ' Only the director row is deleted here; this method does not touch its
            ' DiretorCicloDocente rows.
            ActiveRecord(Of DALPESSOAL.DiretorCiclo).Delete(PK)
        End Sub

        Public Sub DeleteDiretorCicloDocente(PK As Integer, Nome As String, UtilizadorLOG As String)
            ' The same zero-key guard as DeleteDiretorCiclo applies, skipping both the log entry
            ' and the delete.
            If PK = 0 Then Exit Sub

            Dim BDpers As TabelasGeraisService = New TabelasGeraisService
            ' The log text keeps the key and the given name, since the row itself is gone after
            ' the next line.
            BDpers.SaveRegistoLOG(Date.Now.Year, "APAGOU DIRETOR CICLO DOCENTE", "Apagou PK:" & PK & ", Nome:" & Nome & "", , UtilizadorLOG)

            ActiveRecord(Of DALPESSOAL.DiretorCicloDocente).Delete(PK)
        End Sub
    End Class
End Namespace
