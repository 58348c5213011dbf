' Adds an enrollment line for discipline 1006 to every enrollment in year levels 14–16 of a given
' school year. It first maps each class to its offer-turn for that discipline, then lists the
' enrollments of those classes. Enrollments whose class has no mapped offer-turn, or that already
' have a line for it, are skipped. The insert statements are built as text and run in batches of
' 200.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.SQL
Imports System.Data.SqlClient

Public Class MatricularCidadaniaEmMassa

    Public Shared Sub Run(anoL As Integer)
        Dim ot = Q(BdItem.EnsinoBasico, "select distinct pk_turma, pk_ofertaturno from m_turma join m_ofertacurricular on pk_turma = fk_turma" +
                   " join m_ofertaturno on pk_ofertacurricular = fk_ofertacurricular" +
                   " join c_matrizcurricular on fk_matrizcurricular = pk_matrizcurricular" +
                   " where anolectivo = @anoL and fk_disciplina = 1006 and fk_ano in (14, 15, 16)",
                   SQL.Parameter("anoL", anoL)).ToDictionary(Of Integer, Integer)("pk_turma", "pk_ofertaturno")

        Dim alunos = Q(BdItem.EnsinoBasico, "select distinct pk_turma, pk_matricula from m_turma join m_matricula on pk_turma = fk_turma" +
                       " where anolectivo = @anoL and fk_ano in (14, 15, 16)",
                       SQL.Parameter("anoL", anoL))

        Dim inserts As New List(Of String)
        For Each row As DataRow In alunos.Rows

            Dim idturma = row.Try("pk_turma", 0)
            Dim idMat = row.Try("pk_matricula", 0)
            ' A class missing from the map gives 0 and its enrollments are skipped.
            Dim idOT = ot.Try(idturma, 0)

            If idOT = 0 Then Continue For

            ' One lookup per enrollment stops a second line being inserted for the same offer-turn
            ' on a repeat run.
            Dim exists = Q(BdItem.EnsinoBasico, "select * from M_LinhaMatricula where FK_Matricula = @idMatricula and FK_OfertaTurno = @idOT",
                           SQL.Parameter("idMatricula", idMat), SQL.Parameter("idOT", idOT))
            If exists.Rows.Count > 0 Then Continue For

            ' New lines get situation 1 and the AUX_CIDADANIA creator tag, with ids concatenated
            ' into the SQL text.
            inserts.Add("insert into m_linhamatricula (fk_matricula, fk_ofertaturno, fk_situacaomatricula, createdon, createdby, melhoriasecundario) values (" & idMat & ", " & idOT & ", 1, GETDATE(), 'AUX_CIDADANIA', 0);")


        Next

        ' Splits the statements into groups of 200, each joined by newlines and executed as one
        ' batch, so 450 inserts run as three batches.
        For Each part In (New GLOBAL_.UtilService).GetSplittedList(inserts, 200)
            X(BdItem.EnsinoBasico, String.Join(vbNewLine, part), SQL.EmptyParam)
        Next

    End Sub
End Class
