' Builds a report table for one enrolment, class and period, with one row per discipline and
' parameter. A discipline with no matching parameters gets a single row with blank parameter
' fields. Disciplines come from the class service, and each one's synthesis and classification
' come from the assessment helper. Parameter grades are looked up through the note key of each
' enrolment line. After all rows exist, attendance columns and a legend of alineas are added, and
' only the first row is filled.
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALENSINOBASICO

Namespace Semestres.Relatorios
Public Class EB061a

    ''' <summary>
    ''' If the class service lists no disciplines, the result has only the six base columns and no
    ''' rows.
    ''' </summary>
    Public Function ListarA(pkMatricula As Integer, idAno As Integer, momento As OrganizacaoPeriodo, pkTurma As Integer, usaSumarios As Boolean, mostraTodasDisciplinas As Boolean) As DataTable
        Dim slistaNotas As New List(Of Integer)
        Dim sRetAlineas As String = ""

        Dim vMatriculaSv As New EnsinoBasico.MatriculasNovoLayoutService
        Dim tSv As New EnsinoBasico.TurmaServiceNovoLayout
        Dim uSv As New GLOBAL_.UtilService

        'tabela de retornos
        Dim res As New DataTable
        res.Columns.Add("Disc1", GetType(String))
        res.Columns.Add("SD1", GetType(String))
        res.Columns.Add("Dominio", GetType(String))
        res.Columns.Add("Parametro", GetType(String))
        res.Columns.Add("Classif_Disc", GetType(String))
        res.Columns.Add("Classificacao", GetType(String))
        res.AcceptChanges()

        'LISTA DISCIPLINAS NO REGIME QUE ESTA 
        Dim lListaDiscPorTurma As List(Of DALDTOs.DTODisciplinaAluno)

        lListaDiscPorTurma = tSv.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

        'SEPARA AS DISCIPLINAS
        Dim lDisciplinas As New List(Of DTODisciplina)
        ' Only key, option group and discipline type are kept, which is the input the synthesis
        ' helper takes.
        lListaDiscPorTurma.ForEach(Sub(x) lDisciplinas.Add(New DTODisciplina(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar, x.IdTipoDisciplina)))

        Dim vMat As Matricula = New Matricula(pkMatricula)
        'OBTER SINTESES DE TODAS DISCIPLINAS DA MATRICULA PARA AQUELE TERMO
        Dim lNotasAlinea = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, vMat.Fk_Aluno, lDisciplinas, momento, True)

        'OBTER AS POSSIVEIS CLASSIFICAÇÕES NO MOMENTO DOS PARAMETROS DAS DITAS DISCIPLINAS
        Dim lLmPks = (From dls In lListaDiscPorTurma Select dls.Pk_LinhaMatricula)


        ' Maps each enrolment line to its note key; a second note for the same line would make
        ' ToDictionary throw.
        Dim lNotas = (From l In (New LinhaMatriculaNotaCollection).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, SubSonic.Comparison.In, lLmPks).Load()).ToDictionary(Function(x) x.Fk_LinhaMatricula, Function(x) x.Pk_LinhaMatriculaNota)

        'OBTER A LISTA DE PARAMENTROS
        Dim lParams = vMatriculaSv.DaListaParametrosParaRelatorios(lNotas.Values.ToList, momento.Id)


        For Each dtoLeg As DALDTOs.DTODisciplinaAluno In lListaDiscPorTurma

            Dim nt As DALDTOs.DTONotaAlineaSinteseAlunoDisciplina
            ' Matching needs both the discipline and its option group, so an option discipline
            ' picks its own synthesis entry.
            nt = lNotasAlinea.Find(Function(x) x.PK_Disciplina = dtoLeg.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = dtoLeg.Fk_GrupoOpcaoDisciplinar)
            ' The classification normally prefers the description and falls back to the value when
            ' the description is empty.
            Dim asintese As String = nt.Descricao
            If nt.Descricao = "" Then
                asintese = nt.Valor
            End If

            Dim temnota As Boolean = False
            ' For alinea entries that are not grades, the order is reversed: with Valor "B" and
            ' Descricao "Bom" this gives "B", not "Bom".
            If Not nt.IsNota AndAlso nt.FK_Alinea > 0 Then
                'ALTERNATIVA
                asintese = nt.Valor
                If nt.Valor = "" Then
                    asintese = nt.Descricao
                End If

            End If

            'Alineas Gerais
            'agrupar alineas
            If Not nt.IsNota And nt.FK_Alinea <> 0 And Not slistaNotas.Contains(nt.FK_Alinea) Then
                ' Tracking FK_Alinea keeps each alinea once in the legend, however many
                ' disciplines use it.
                slistaNotas.Add(nt.FK_Alinea)
                sRetAlineas &= "; " & nt.Valor & " » " & nt.Descricao
            End If
            'cada parametro da disciplina efectiva
            For Each p As DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao In lParams.FindAll(Function(x) x.PK_LinhaMatriculaNota = nt.PK_LinhaMatriculaNota)
                ' Parameters are linked to this discipline through the note key of its synthesis
                ' entry.
                res.Rows.Add(dtoLeg.NomeExtenso, nt.Sintese, p.Area, p.Parametro, asintese, p.Nota)
                temnota = True 'pelo menos um 
            Next
            'caso nao tenha passado nos parametros
            If temnota = False Then
                ' Keeps the discipline visible in the report even when no parameter matched.
                res.Rows.Add(dtoLeg.NomeExtenso, nt.Sintese, "", "", asintese, "")
            End If

        Next
        res.AcceptChanges()
        If res.Rows.Count = 0 Then
            Return res
        End If

        ' Columns added after the rows exist hold DBNull in every row until they are set.
        res.Columns.Add("APrevistas", GetType(Double))
        res.Columns.Add("ADadas", GetType(Double))
        res.Columns.Add("AAssistidas", GetType(Double))
        res.Columns.Add("FJustificadas", GetType(Double))
        res.Columns.Add("FInjustificadas", GetType(Double))
        res.Columns.Add("Total", GetType(Double))
        res.Columns.Add("Alinea", GetType(String))

        res.AcceptChanges()
        Dim la As DataRow
        ' Only the first row carries the alinea legend and the totals, so repeated data stays out
        ' of later rows.
        la = res.Rows(0)

        la("Alinea") = ""
        If sRetAlineas.Length > 2 Then
            ' Substring(2) drops the leading "; ", so "; B » Bom; A » Alt" becomes "B » Bom; A »
            ' Alt".
            la("Alinea") = Trim(sRetAlineas.Substring(2))
        End If
        'faltas globais 
        Dim vPdaSv As New PDAService
        ' Attendance totals come from the first record returned for the enrolment in this period.
        Dim fs = vPdaSv.DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, momento, True, True, True).FirstOrDefault
        la("APrevistas") = fs.AulasPrevistas
        la("ADadas") = fs.AulasDadas
        la("AAssistidas") = fs.AulasAssistidas
        la("FJustificadas") = fs.FaltasJustificadas
        la("FInjustificadas") = fs.FaltasInjustificadasEDisciplinares
        la("Total") = fs.FaltasTotais

        res.AcceptChanges()

        Return res

    End Function


End Class
End Namespace
