Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Semestres

    ''' <summary>
    ''' The grades and alineas of a moment for the students and subjects of a class's grading sheet,
    ''' loaded once (ImpressoesService.DaListaNotasEAlineasPorMatriculasEDisciplinas) and then read per
    ''' student and subject; and the legends the sheets print under the grades.
    ''' </summary>
    Partial Public Class ImpressoesPautasAvaliacaoHelper

        Private ReadOnly _avaliacoes As ILookup(Of String, ImpressoesService.AvaliacaoPauta)

        Public Sub New(avaliacoes As IEnumerable(Of ImpressoesService.AvaliacaoPauta))
            _avaliacoes = avaliacoes.ToLookup(Function(x) Chave(x.Fk_Matricula, x.Fk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
        End Sub

        Private Shared Function Chave(idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer) As String
            Return idMatricula & "#" & idDisciplina & "#" & idGrupo
        End Function

        Public Shared Function InitPorMatriculasEDisciplinas(pkTurma As Integer, lDisciplinas As List(Of DTODisciplinasTurma), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, Optional lDisciplinasValidacao As List(Of DTODisciplinasTurma) = Nothing) As ImpressoesPautasAvaliacaoHelper
            Return Init(pkTurma, lDisciplinas.Select(Function(d) New DTODisciplina(d.PK_Disciplina, d.FK_GrupoOpcaoDisciplinar, d.IDTipo)), pksMatriculas, periodo, anoLetivo, lDisciplinasValidacao)
        End Function

        Public Shared Function InitPorMatriculasEDisciplinas(pkTurma As Integer, lDisciplinas As List(Of DALDTOs.DTODisciplina), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, Optional lDisciplinasValidacao As List(Of DTODisciplinasTurma) = Nothing) As ImpressoesPautasAvaliacaoHelper
            Return Init(pkTurma, lDisciplinas.Select(Function(d) New DTODisciplina(d.Pk_Disciplina, d.Fk_GrupoOpcaoDisciplinar, d.FK_TipoDisciplina)), pksMatriculas, periodo, anoLetivo, lDisciplinasValidacao)
        End Function

        ''' <summary>The CEF subjects carry no subject type: their grades are read with type 0.</summary>
        Public Shared Function InitPorMatriculasEDisciplinas(pkTurma As Integer, lDisciplinas As List(Of DTODisciplinaECategoriaCEF), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, Optional lDisciplinasValidacao As List(Of DTODisciplinasTurma) = Nothing) As ImpressoesPautasAvaliacaoHelper
            Return Init(pkTurma, lDisciplinas.Select(Function(d) New DTODisciplina(d.PK_Disciplina, d.FK_GrupoOpcaoDisciplinar, 0)), pksMatriculas, periodo, anoLetivo, lDisciplinasValidacao)
        End Function

        ''' <summary>
        ''' lDisciplinasValidacao: the class's subjects (also those of articulated teaching) against which
        ''' a grade stored under another subject type is still taken; none when Nothing.
        ''' </summary>
        Private Shared Function Init(pkTurma As Integer, lDisciplinas As IEnumerable(Of DTODisciplina), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, lDisciplinasValidacao As List(Of DTODisciplinasTurma)) As ImpressoesPautasAvaliacaoHelper
            Dim validacao As New List(Of DTODisciplina)
            If lDisciplinasValidacao IsNot Nothing Then validacao.AddRange(lDisciplinasValidacao.Select(Function(d) New DTODisciplina(d.PK_Disciplina, d.FK_GrupoOpcaoDisciplinar, d.IDTipo)))
            Return New ImpressoesPautasAvaliacaoHelper(ImpressoesService.DaListaNotasEAlineasPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList(), pksMatriculas, periodo, anoLetivo, validacao))
        End Function

        ''' <summary>The entries of a student's subject; a type of 0 takes every type.</summary>
        Public Function GetAvals(idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As List(Of ImpressoesService.AvaliacaoPauta)
            Return _avaliacoes(Chave(idMatricula, idDisciplina, idGrupo)).Where(Function(x) idTipo = 0 OrElse x.FK_TipoDisciplina = idTipo).ToList()
        End Function

        ''' <summary>The first entry of a student's subject, Nothing when there is none.</summary>
        Public Function GetAval(idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As ImpressoesService.AvaliacaoPauta
            Return GetAvals(idMatricula, idDisciplina, idGrupo, idTipo).FirstOrDefault()
        End Function

        ''' <summary>
        ''' The grade a sheet prints for a student's subject, from its entries in turn: a grade sets cf
        ''' and positiva (1 positive, 0 negative) and, when not numeric, adds its legend to legendasNotas
        ''' (ordered by the grade's order); an alinea without a grade sets cf and adds its legend to
        ''' legendasAlineas. Without either, cf and positiva keep what they held.
        ''' </summary>
        Public Sub Update_CF_Positiva(idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, ByRef cf As String, ByRef positiva As Integer,
                                      legendasNotas As Dictionary(Of String, Integer), legendasAlineas As List(Of String))
            Update_CF_Positiva_NotasInternas(False, False, idMatricula, idDisciplina, idGrupo, idTipo, cf, positiva, Nothing, legendasNotas, legendasAlineas)
        End Sub

        ''' <summary>
        ''' As Update_CF_Positiva; notasInternas prints the internal grade where the entry has one, and
        ''' alineasSeparadas puts an alinea in its own column (alinea, with its legend) instead of in cf.
        ''' </summary>
        Public Sub Update_CF_Positiva_NotasInternas(notasInternas As Boolean, alineasSeparadas As Boolean, idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer,
                                                    ByRef cf As String, ByRef positiva As Integer, ByRef alinea As String,
                                                    legendasNotas As Dictionary(Of String, Integer), legendasAlineas As List(Of String))
            For Each ava In GetAvals(idMatricula, idDisciplina, idGrupo, idTipo)
                Dim valor = If(notasInternas AndAlso Not String.IsNullOrEmpty(ava.NotaInterna), ava.NotaInterna, ava.ValorNota)
                If Not String.IsNullOrEmpty(valor) Then
                    cf = valor
                    positiva = If(ava.PostivaNota, 1, 0)
                    If Not IsNumeric(valor) Then legendasNotas(valor & " » " & ava.DescricaoNota) = ava.OrdemNotas
                ElseIf Not alineasSeparadas AndAlso ava.Fk_Alinea <> 0 Then
                    cf = ava.ValorAlinea
                    legendasAlineas.Add(ava.ValorAlinea & " » " & ava.DescricaoAlinea)
                End If
                If alineasSeparadas AndAlso ava.Fk_Alinea <> 0 Then
                    alinea = ava.ValorAlinea
                    legendasAlineas.Add(ava.ValorAlinea & " » " & ava.DescricaoAlinea)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds a student's absences in a subject (dtFaltas: Fk_Matricula, Fk_Disciplina,
        ''' Fk_GrupoOpcaoDisciplinar, Fk_TipoFalta, Faltas) to the counts: unjustified (types 1 and 3) to
        ''' faltasI, justified (type 4) to faltasJ, all three to faltasTotais; other types are not counted.
        ''' The counts are the same with or without comFaltasTotais: the sheet picks its columns.
        ''' </summary>
        Public Shared Sub UpdateFaltas_EB031(ByRef faltasI As Integer, ByRef faltasJ As Integer, ByRef faltasTotais As Integer, comFaltasTotais As Boolean, dtFaltas As DataTable,
                                             idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer)
            Dim filtro = "Fk_Matricula = " & idMatricula & " AND Fk_Disciplina = " & idDisciplina & " AND Fk_GrupoOpcaoDisciplinar = " & idGrupo
            For Each r As DataRow In dtFaltas.Select(filtro)
                Dim faltas As Integer = r.Try("Faltas", 0)
                Select Case r.Try("Fk_TipoFalta", 0)
                    Case 1, 3
                        faltasI += faltas
                        faltasTotais += faltas
                    Case 4
                        faltasJ += faltas
                        faltasTotais += faltas
                End Select
            Next
        End Sub

        ''' <summary>The legends, by the order their grades give, on every row (LegendaNotas, Alineas).</summary>
        Public Shared Sub SetLegendas(dt As DataTable, legendasNotas As Dictionary(Of String, Integer), alineas As List(Of String))
            SetLegendas(dt, legendasNotas.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList(), alineas)
        End Sub

        ''' <summary>
        ''' Writes the grade legends into LegendaNotas and the alinea legends into Alineas of every row,
        ''' each without repeats and separated by "; ".
        ''' </summary>
        Public Shared Sub SetLegendas(dt As DataTable, legendasNotas As List(Of String), alineas As List(Of String))
            Dim sNotas As String = String.Join("; ", legendasNotas.Distinct())
            Dim sAlineas As String = String.Join("; ", alineas.Distinct())
            For Each r As DataRow In dt.Rows
                r("LegendaNotas") = sNotas
                r("Alineas") = sAlineas
            Next
            dt.AcceptChanges()
        End Sub

    End Class

End Namespace
