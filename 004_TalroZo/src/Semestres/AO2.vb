' Builds a four-column table of planned and given lesson counts per subject and shift for one
' pkTurma and momento. It loads the records once and looks up subject names and shifts in bulk. It
' then adds one row for each distinct subject and shift pair.
Imports InovarDal.IdentOrmModel
Imports TalroZo.EnsinoBasico
Imports System.Data
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections


Namespace Semestres
Public Class AO2

    Public Shared Function GetDados(anoLetivo As Int32, pkTurma As Int32, momento As OrganizacaoPeriodo) As DataTable
        Dim t As New DataTable()

        t.Columns.Add("Disciplina", GetType(String))
        t.Columns.Add("Turno", GetType(String))
        t.Columns.Add("AulasPrevistas", GetType(String))
        t.Columns.Add("AulasDadas", GetType(String))

        t.AcceptChanges()

        Dim pdas As List(Of DTOPDAFaltasAluno) = (New PDAService).DaPDAsTurmaSemFaltas(pkTurma, momento, True)
        Dim disciplinas = UtilService.HashNomesDisciplinas(pdas.Select(Function(x) x.PK_Disciplina)) 'Busca disciplinas
        Dim turnos = UtilService.HashOfertaTurno(pdas.Select(Function(x) x.PK_OfertaTurno)) 'Busca turnos

        ' Key fields make the anonymous type compare by value, so Distinct leaves one row per
        ' pair.
        For Each par In pdas.Select(Function(i) New With {Key i.PK_Disciplina, Key i.PK_OfertaTurno}).Distinct()
            Dim pkdisciplina As Int32 = par.PK_Disciplina
            Dim pkTurno As Int32 = par.PK_OfertaTurno
            Dim ptr = pdas.Where(Function(x) x.PK_OfertaTurno = pkTurno AndAlso x.PK_Disciplina = pkdisciplina)
            ' Max takes the largest count among the pair's records rather than their sum, so
            ' counts of 10 and 12 give 12.
            Dim aulasPrevistas = ptr.Max(Function(x) x.AulasPrevistas)
            Dim aulasDadas = ptr.Max(Function(x) x.AulasDadas)

            ' A missing subject yields an empty name, and a missing shift falls back to a new
            ' OfertaTurno's Numero.
            t.Rows.Add(disciplinas.Try(pkdisciplina, ""), turnos.Try(pkTurno, New OfertaTurno).Numero, aulasPrevistas, aulasDadas)
        Next
        Return t
    End Function
End Class
End Namespace
