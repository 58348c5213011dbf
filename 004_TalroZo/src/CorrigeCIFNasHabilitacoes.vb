' Finds secondary-school grade rows whose CIF is 0 but that have a final grade, and recomputes and
' saves the CIF where the recorded yearly grades match the years the curriculum offers the
' subject. RegistoDeAvaliacao is a plain data holder for one subject's assessment values and IDs,
' filled by one of two constructors. CorrigeCIFNasHabilitacoes loads the flagged grade rows, loads
' their parent records by the parent keys, and walks each parent's rows. It asks the secondary
' service which years lack the subject and calls the assessment service to compute each CIF.
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic

''' <summary>
''' Holds one subject's assessment data: yearly and period grades, CIF, exam and final values, and
''' the related IDs.
''' </summary>
Public Class RegistoDeAvaliacao
    Public Property Formacao As String
    Public Property Disciplina As String
    Public Property GrupoDisciplina As String
    Public Property Hab10Ano As String
    Public Property Hab11Ano As String
    Public Property Hab12Ano As String
    Public Property HabCIF As String
    Public Property HabExame As String
    Public Property HabNotaFinal As String
    Public Property Aval1P As String
    Public Property Aval2P As String
    Public Property Aval3P As String
    Public Property Aval1PDescricao As String
    Public Property Aval2PDescricao As String
    Public Property Aval3PDescricao As String
    Public Property Alinea1P As Integer
    Public Property Alinea2P As Integer
    Public Property Alinea3P As Integer
    Public Property CIF As String
    Public Property Exame As String
    Public Property Final As String
    Public Property Averbamento As Integer
    Public Property IDHabilitacao As Integer
    Public Property IDDisciplina As Integer
    Public Property IDGrupo As Integer
    Public Property IDTipo As Integer
    Public Property IDLinhaMatricula As Integer
    Public Property IDLinhaMatriculaNota As Integer
    Public Property IDHabDisciplina As Integer
    Public Property IDSituacao As Integer
    Public Property NotaExameInterna As Integer
    Public Property NotaExameExterna As Integer
    Public Property DisciplinaSujeitaExame As Boolean
    Public Property DisciplinaEnsArticulado As Boolean
    Public Property PK_MatrizCurricular As Integer
    ''' <summary>
    ''' Starts as True and neither constructor changes it, so it is False only when a caller sets
    ''' it.
    ''' </summary>
    Public Property DisciplinaTemAvaliacao As Boolean = True
    ''' <summary>
    ''' Builds a record from per-period grades, their descriptions and paragraph numbers, plus CIF,
    ''' exam, final and matriculation IDs. The yearly Hab* values are not among the parameters.
    ''' </summary>
    Sub New(ByVal Formacao As String, ByVal Disciplina As String, ByVal GrupoDisciplina As String, ByVal Aval1P As String, ByVal Aval2P As String, ByVal Aval3P As String, _
         ByVal Aval1PDescricao As String, ByVal Aval2PDescricao As String, ByVal Aval3PDescricao As String, ByVal Alinea1P As Integer, ByVal Alinea2P As Integer, _
         ByVal Alinea3P As Integer, ByVal CIF As String, ByVal Exame As String, ByVal Final As String, ByVal Averbamento As Integer, ByVal IDHabilitacao As Integer, _
         ByVal IDDisciplina As Integer, ByVal IDGrupo As Integer, ByVal IDTipo As Integer, ByVal IDLinhaMatricula As Integer, ByVal IDLinhaMatriculaNota As Integer, _
         ByVal IDSituacao As Integer, ByVal NotaExameInterna As Integer, ByVal NotaExameExterna As Integer, ByVal DisciplinaSujeitaExame As Boolean, _
         ByVal DisciplinaEnsArticulado As Boolean)

        Me.Formacao = Formacao
        Me.Disciplina = Disciplina
        Me.GrupoDisciplina = GrupoDisciplina
        Me.Hab10Ano = Hab10Ano
        Me.Hab11Ano = Hab11Ano
        Me.Hab12Ano = Hab12Ano
        Me.HabCIF = HabCIF
        Me.HabExame = HabExame
        Me.HabNotaFinal = HabNotaFinal
        Me.Aval1P = Aval1P
        Me.Aval2P = Aval2P
        Me.Aval3P = Aval3P
        Me.Aval1PDescricao = Aval1PDescricao
        Me.Aval2PDescricao = Aval2PDescricao
        Me.Aval3PDescricao = Aval3PDescricao
        Me.Alinea1P = Alinea1P
        Me.Alinea2P = Alinea2P
        Me.Alinea3P = Alinea3P
        Me.CIF = CIF
        Me.Exame = Exame
        Me.Final = Final
        Me.Averbamento = Averbamento
        Me.IDHabilitacao = IDHabilitacao
        Me.IDDisciplina = IDDisciplina
        Me.IDGrupo = IDGrupo
        Me.IDTipo = IDTipo
        Me.IDLinhaMatricula = IDLinhaMatricula
        Me.IDLinhaMatriculaNota = IDLinhaMatriculaNota
        Me.IDSituacao = IDSituacao
        Me.NotaExameInterna = NotaExameInterna
        Me.NotaExameExterna = NotaExameExterna
        Me.DisciplinaSujeitaExame = DisciplinaSujeitaExame
        Me.IDHabDisciplina = IDHabDisciplina
        Me.DisciplinaEnsArticulado = DisciplinaEnsArticulado

    End Sub
    ''' <summary>
    ''' Builds a record from the yearly grades, CIF, exam and final grade. Period, matriculation and
    ''' exam-mark properties keep their type defaults: Nothing for strings, 0 for integers, False
    ''' for booleans.
    ''' </summary>
    Sub New(ByVal Formacao As String, ByVal Disciplina As String, ByVal GrupoDisciplina As String, ByVal Hab10Ano As String, ByVal Hab11Ano As String, ByVal Hab12Ano As String, _
    ByVal HabCIF As String, ByVal HabExame As String, ByVal HabNotaFinal As String, ByVal IDHabilitacao As Integer, ByVal IDDisciplina As Integer, ByVal IDGrupo As Integer, _
    ByVal IDTipo As Integer, ByVal DisciplinaSujeitaExame As Boolean, ByVal IDHabDisciplina As Integer)

        Me.Formacao = Formacao
        Me.Disciplina = Disciplina
        Me.GrupoDisciplina = GrupoDisciplina
        Me.Hab10Ano = Hab10Ano
        Me.Hab11Ano = Hab11Ano
        Me.Hab12Ano = Hab12Ano
        Me.HabCIF = HabCIF
        Me.HabExame = HabExame
        Me.HabNotaFinal = HabNotaFinal
        Me.IDHabilitacao = IDHabilitacao
        Me.IDDisciplina = IDDisciplina
        Me.IDGrupo = IDGrupo
        Me.IDTipo = IDTipo
        Me.DisciplinaSujeitaExame = DisciplinaSujeitaExame
        Me.IDHabDisciplina = IDHabDisciplina

    End Sub
End Class
Public Class CorrigeCIFNasHabilitacoes

    ''' <summary>
    ''' Runs one correction pass over every grade row that has CIF 0 and a non-empty final grade.
    ''' Each qualifying row is saved as soon as its CIF is computed, so a failure partway leaves
    ''' earlier rows already saved.
    ''' </summary>
    Public Sub CarregaHabilitacoesSemCIFeComNotaFinal()

        Dim sService As New EnsinoSecundario.AvaliacoesService
        Dim _secundarioService As New EnsinoSecundario.SecundarioService

        ' Selects the candidate rows: CIF equal to 0 and NotaFinal not equal to the empty string.
        Dim tHabilitacoesSecundarioNota As List(Of HabilitacoesSecundarioNota) = _
            DB.Select.From(HabilitacoesSecundarioNota.Schema) _
                .Where(HabilitacoesSecundarioNota.Columns.Cif).IsEqualTo(0) _
                .And(HabilitacoesSecundarioNota.Columns.NotaFinal).IsNotEqualTo("").ExecuteAsCollection(Of _
                    HabilitacoesSecundarioNotaCollection).GetList


        Dim tHabilitacoes As IEnumerable(Of Integer)
        ' Parent keys taken from the candidate rows' Fk_HabilitacoesSecundario column. They drive
        ' the In filter below, so only parents with at least one candidate row are loaded.
        tHabilitacoes = Lists.Distinct(tHabilitacoesSecundarioNota, HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario)

        Dim tSecundario As HabilitacoesSecundarioCollection = New HabilitacoesSecundarioCollection().Where(HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario, SubSonic.Comparison.In, tHabilitacoes).Load()

        ' Each parent supplies Fk_Curriculo, which the service needs to know which years include a
        ' subject.
        For Each secundario In tSecundario

            Dim idHabilitacoesSecundario As Integer = secundario.Pk_HabilitacoesSecundario
            ' The candidate rows that belong to this parent, matched on the foreign key.
            Dim tSecundarioNotas = tHabilitacoesSecundarioNota.FindAll(Function(x As HabilitacoesSecundarioNota)
                                                                           Return x.Fk_HabilitacoesSecundario = idHabilitacoesSecundario
                                                                       End Function)
            Dim tNotaPortugues As HabilitacoesSecundarioNota = tSecundarioNotas.Find(Function(x As HabilitacoesSecundarioNota)
                                                                                         Return x.Fk_Disciplina = 185 'Português
                                                                                     End Function)
            Dim tExame As Boolean = tNotaPortugues IsNot Nothing AndAlso tNotaPortugues.Exame11Ano


            For Each secundarioNota In tSecundarioNotas
                ' Years in which this curriculum does not have the subject for the given subject
                ' type. Only its Count is used below.
                Dim tDisciplinasEmFaltaSecundario As List(Of Integer) = _secundarioService.DaListaAnosQueDisciplinaNaoTem(secundario.Fk_Curriculo, secundarioNota.Fk_Disciplina, secundarioNota.Fk_TipoDisciplina)

                Dim anosDeveraTerNota As Integer = 3 - tDisciplinasEmFaltaSecundario.Count

                Dim minNotas As Integer = 0

                ' Starts at 3 years without a grade, and drops by one for each of the 10th, 11th
                ' and 12th year grades that is non-blank after trimming.
                Dim TotalAnosSemNotas As Integer = 3

                If Trim(secundarioNota.Nota10Ano) <> "" Then TotalAnosSemNotas = TotalAnosSemNotas - 1
                If Trim(secundarioNota.Nota11Ano) <> "" Then TotalAnosSemNotas = TotalAnosSemNotas - 1
                If Trim(secundarioNota.Nota12Ano) <> "" Then TotalAnosSemNotas = TotalAnosSemNotas - 1

                ' A CIF is computed only when the years without a grade equal the years the
                ' subject is missing. Example: the subject is missing in one year, and the
                ' 10th-year grade is blank while the 11th and 12th are filled. Both counts are 1,
                ' so the CIF is computed over 2 years. If the 12th-year grade were also blank, the
                ' counts would be 1 and 2, and the row is skipped with its CIF left at 0.
                If tDisciplinasEmFaltaSecundario.Count = TotalAnosSemNotas Then
                    Dim disciplinas As Integer = 3 - tDisciplinasEmFaltaSecundario.Count
                    ' Passes all three yearly grades, 0, and the number of years the subject
                    ' exists.
                    secundarioNota.Cif = sService.CalculaCIFDaDisciplina(secundarioNota.Nota10Ano, secundarioNota.Nota11Ano, secundarioNota.Nota12Ano, 0, disciplinas)
                    secundarioNota.Save()

                End If
            Next
        Next
    End Sub

End Class
