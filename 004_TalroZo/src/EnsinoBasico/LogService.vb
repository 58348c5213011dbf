Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack
Imports SubSonic

Namespace EnsinoBasico

    ''' <summary>
    ''' The audit log of basic education: entries go to D_Log of the basic-education database, the
    ''' archive is DALIMAGENS.Log. The SetLog overloads, CanRunTask and the archive readers are the
    ''' adult-education service's; only the reads and writes of the log table are this database's.
    ''' </summary>
    Public Class LogService
        Inherits EducacaoFormacaoAdultos.LogService

        Public Class LogItem
            Inherits EducacaoFormacaoAdultos.LogItem
        End Class

        Public Sub New()
            MyBase.New("", "")
        End Sub

        Public Sub New(utilizador As String, ip As String)
            MyBase.New(utilizador, ip)
        End Sub

        Public Overrides Sub SetLog(task As String, description As String, Optional file As Byte() = Nothing, Optional fileName As String = "")
            Dim l As New DALENSINOBASICO.Log
            l.Ip = _ip
            l.Tipo = task
            l.Descricao = description
            ' The file is stored only when given, with its name.
            If file IsNot Nothing Then
                l.Ficheiro = file
                l.NomeFicheiro = fileName
            End If
            l.Save(_utilizador)
        End Sub

        Public Overrides Sub DeleteLog(task As String)
            DALENSINOBASICO.Log.Delete(DALENSINOBASICO.Log.Columns.Tipo, task)
            DALIMAGENS.Log.Delete(DALIMAGENS.Log.Columns.Tipo, task)
        End Sub

        Public Overrides Function GetLogDescription(task As String) As String
            Return New DALENSINOBASICO.Log(DALENSINOBASICO.Log.Columns.Tipo, task).Descricao
        End Function

        Public Overrides Function TaskAlreadyRunned(task As String) As Boolean
            If Not New DALENSINOBASICO.Log(DALENSINOBASICO.Log.Columns.Tipo, task).IsNew Then Return True
            Return Not New DALIMAGENS.Log(DALIMAGENS.Log.Columns.Tipo, task).IsNew
        End Function

        Public Overrides Function TaskLastRunned(task As String) As DateTime
            Using dt As DataTable = DALENSINOBASICO.DB.Select("TOP 1 " & DALENSINOBASICO.Log.Columns.CreatedOn).
                           From(DALENSINOBASICO.Log.Schema).
                           Where(DALENSINOBASICO.Log.Columns.Tipo).IsEqualTo(task).
                           OrderDesc(DALENSINOBASICO.Log.Columns.CreatedOn).ExecuteDataSet.Tables(0)
                If dt.Rows.Count > 0 Then Return dt.FirstCell(Of DateTime)(New DateTime(1900, 1, 1))
            End Using
            Using dt As DataTable = DALIMAGENS.DB.Select("TOP 1 " & DALIMAGENS.Log.Columns.CreatedOn).
                           From(DALIMAGENS.Log.Schema).
                           Where(DALIMAGENS.Log.Columns.Tipo).IsEqualTo(task).
                           OrderDesc(DALIMAGENS.Log.Columns.CreatedOn).ExecuteDataSet.Tables(0)
                Return dt.FirstCell(Of DateTime)(New DateTime(1900, 1, 1))
            End Using
        End Function

        ''' <summary>The entries of a task, oldest first.</summary>
        Private Function GetEntries(task As String) As DALENSINOBASICO.LogCollection
            Return New DALENSINOBASICO.LogCollection().Where(DALENSINOBASICO.Log.Columns.Tipo, task).
                OrderByAsc(DALENSINOBASICO.Log.Columns.CreatedOn).Load()
        End Function

        Private Shared Function NewItem(l As DALENSINOBASICO.Log, obj As Object) As LogItem
            Return New LogItem With {.CreatedBy = l.CreatedBy, .CreatedOn = l.CreatedOn, .IP = l.Ip, .Obj = obj}
        End Function

        ''' <summary>The entries of a task, each with its description as Obj.</summary>
        Public Function GetLogWithDetails(task As String) As IEnumerable(Of LogItem)
            Return GetEntries(task).Select(Function(l) NewItem(l, l.Descricao)).ToList()
        End Function

        ''' <summary>The entries of a task, each with the table it logged as Obj (an empty table when unreadable).</summary>
        Public Function GetLogsAsDataTableWithDetails(task As String) As IEnumerable(Of LogItem)
            Return GetEntries(task).Select(Function(l) NewItem(l, GetLogAsDataTable(l.Ficheiro, l.NomeFicheiro, l.Descricao))).ToList()
        End Function

        ''' <summary>The entries of a task, each with the record it logged as Obj (Nothing when unreadable).</summary>
        Public Function GetLogAsSubSonicWithDetails(Of T As {RecordBase(Of T), New})(task As String) As IEnumerable(Of LogItem)
            Return GetEntries(task).Select(Function(l) NewItem(l, ParseRecord(Of T)(l.Descricao))).ToList()
        End Function

        ''' <summary>The entries of a task whose record belongs to one of the students given (its FK_Aluno).</summary>
        Public Function GetLogAsSubSonicWithDetails(Of T As {RecordBase(Of T), New})(task As String, idsAluno As IEnumerable(Of String)) As IEnumerable(Of LogItem)
            Dim ids As New HashSet(Of String)(idsAluno)
            Return GetLogAsSubSonicWithDetails(Of T)(task).Where(Function(i) i.Obj IsNot Nothing AndAlso
                ids.Contains(CStr(CType(i.Obj, T).GetColumnValue(Of Object)(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)))).ToList()
        End Function

        ''' <summary>The entries of a task in the vocational log (009's D_Log), each with its description as Obj.</summary>
        Public Function GetLogWithDetails_Profissional(task As String) As IEnumerable(Of LogItem)
            Return New BriteRix.DAL.LogCollection().Where(BriteRix.DAL.Log.Columns.Tipo, task).
                OrderByAsc(BriteRix.DAL.Log.Columns.CreatedOn).Load().
                Select(Function(l) New LogItem With {.CreatedBy = l.CreatedBy, .CreatedOn = l.CreatedOn, .IP = l.Ip, .Obj = l.Descricao}).ToList()
        End Function

        ''' <summary>A vocational entry with the record its description holds as Obj.</summary>
        Public Function GetLogAsSubSonicWithDetails_Profissional(Of T As {RecordBase(Of T), New})(item As LogItem) As LogItem
            Return New LogItem With {.CreatedBy = item.CreatedBy, .CreatedOn = item.CreatedOn, .IP = item.IP, .Obj = ParseRecord(Of T)(CStr(item.Obj))}
        End Function

        ''' <summary>
        ''' A logged record read back: its XML, else its JSON, else its serialized form; Nothing when
        ''' none of them reads.
        ''' </summary>
        Public Shared Function ParseRecord(Of T As {RecordBase(Of T), New})(text As String) As T
            If String.IsNullOrWhiteSpace(text) Then Return Nothing
            Try
                Return New T().NewFromXML(text)
            Catch
            End Try
            Try
                Return text.FromJson(Of T)
            Catch
            End Try
            Try
                Return text.Deserialize(Of T)
            Catch
            End Try
            Return Nothing
        End Function

#Region "SetLog of other objects"
        ''' <summary>An object that is no record, string or table is logged as its JSON.</summary>
        Public Overloads Sub SetLog(task As String, obj As Object)
            SetLog(task, ServiceStack.Text.JsonSerializer.SerializeToString(obj, obj.GetType()))
        End Sub

        ' Declared here too, so that a table or a record is not taken for an Object above (VB prefers the
        ' overloads of the derived class).
        Public Overloads Sub SetLog(task As String, dt As DataTable)
            MyBase.SetLog(task, dt)
        End Sub

        Public Overloads Sub SetLog(Of T As {RecordBase(Of T), New})(task As String, table As RecordBase(Of T))
            MyBase.SetLog(Of T)(task, table)
        End Sub

        Public Overloads Sub SetLog(Of T As {RecordBase(Of T), New})(task As String, table As IEnumerable(Of RecordBase(Of T)))
            MyBase.SetLog(Of T)(task, table)
        End Sub

        ''' <summary>A SubSonic collection is logged one entry per record, each as its XML; an empty one writes nothing.</summary>
        Public Overloads Sub SetLog(Of TList As ComponentModel.IBindingList)(task As String, list As TList)
            For Each record As Object In list
                SetLog(task, CStr(CallByName(record, "ToXML", CallType.Method)))
            Next
        End Sub

        ''' <summary>Details too long for the description go with it as a text file.</summary>
        Public Overloads Sub SetLog(task As String, description As String, details As String)
            SetLog(task, description, System.Text.Encoding.UTF8.GetBytes(details), $"{task}.txt")
        End Sub
#End Region

#Region "Named entries: the record as it was, logged before it changes or goes"
        ' The tasks are those of the log catalogue (Log/API.vb) where it names one.
        Public Sub FaltaApagada(pkMatriculaFalta As Integer)
            SetLog("Falta Apagada", New DALENSINOBASICO.MatriculaFaltum(pkMatriculaFalta))
        End Sub

        Public Sub FaltaApagadaNaoIntegrado(pkMatriculaFaltaNaoIntegrado As Integer)
            SetLog("Falta Apagada Nao Integrado", New DALENSINOBASICO.MatriculaFaltaNaoIntegrado(pkMatriculaFaltaNaoIntegrado))
        End Sub

        Public Sub CelulaHorarioApagada(pkHorario As Integer)
            SetLog("Celula Horario Apagada", New DALIDENT.Horario(pkHorario))
        End Sub

        Public Sub SumarioEditado(sumario As DALENSINOBASICO.ProfessorSumario)
            SetLog("Sumário alterado", sumario)
        End Sub

        Public Sub SumarioModuloEditado(sumario As DALENSINOBASICO.ProfessorSumarioModulo)
            SetLog("Sumário de módulo alterado", sumario)
        End Sub

        ''' <summary>modulo: the key is a module summary's (ProfessorSumarioModulo), else a summary's (ProfessorSumario).</summary>
        Public Sub SumarioModuloApagado(pkSumario As Integer, modulo As Boolean)
            If modulo Then
                SetLog("Sumário de módulo apagado", New DALENSINOBASICO.ProfessorSumarioModulo(pkSumario))
            Else
                SetLog("Sumário apagado", New DALENSINOBASICO.ProfessorSumario(pkSumario))
            End If
        End Sub

        Public Sub SumarioNaoIntegradoNovo(sumario As DALENSINOBASICO.SumariosNaoIntegrado)
            SetLog("Sumário não integrado criado", sumario)
        End Sub

        Public Sub SumarioNaoIntegradoEditado(sumario As DALENSINOBASICO.SumariosNaoIntegrado)
            SetLog("Sumário não integrado alterado", sumario)
        End Sub

        Public Sub SumarioCargoApagado(pkSumario As Integer)
            SetLog("Sumário de cargo apagado", New DALENSINOBASICO.SumariosActividadesNaoLectiva(pkSumario))
        End Sub

        Public Sub RegistoAgendaApagada(pkProfessorAgenda As Integer)
            SetLog("Registo de agenda apagado", New DALENSINOBASICO.ProfessorAgenda(pkProfessorAgenda))
        End Sub

        ' The lines of a special-needs process (ProcessoNEE).
        Public Sub fucinalidadeNova(linha As DALENSINOBASICO.LinhasProcessoNEE)
            SetLog("Funcionalidade Nova", linha)
        End Sub

        Public Sub funcionalidadeAlterada(linha As DALENSINOBASICO.LinhasProcessoNEE)
            SetLog("Funcionalidade Alterada", linha)
        End Sub

        ''' <summary>The line is gone already, so only its key is logged.</summary>
        Public Sub funcionalidadeApagada(pkLinhaProcesso As Integer)
            SetLog("Funcionalidade Apagada", $"{DALENSINOBASICO.LinhasProcessoNEE.Columns.Pk_LinhasProcessoNEE}: {pkLinhaProcesso}")
        End Sub

        ''' <summary>Logged as the text that the catalogue's reader (Log/DisciplinaApagada.vb) shows.</summary>
        Public Sub DisciplinaApagada(fkTurma As Integer, fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer)
            Dim turma As New DALENSINOBASICO.Turma(fkTurma)
            Dim disciplina As New DALENSINOBASICO.Disciplina(fkDisciplina)
            SetLog("Disciplina Apagada", $"Turma {turma.Designacao} ({turma.AnoLectivo}, PK {fkTurma}): disciplina {disciplina.NomeExtenso} (PK {fkDisciplina}), grupo de opção {fkGrupoOpcaoDisciplinar}")
        End Sub

        ''' <summary>The columns of a school year that changed; nothing is logged when none did.</summary>
        Public Sub SchoolYearChanged(antes As DALIDENT.AnoLectivo, depois As DALIDENT.AnoLectivo)
            Dim changes = DescribeChanges(antes, depois)
            If changes = "" Then Exit Sub
            SetLog("Ano Letivo Alterado", $"{DALIDENT.AnoLectivo.Columns.Pk_AnoLectivo} {depois.Pk_AnoLectivo} ({depois.AnoLectivoX})" & vbCrLf & changes)
        End Sub

        ''' <summary>One "Column: old -> new" line for each column whose value differs.</summary>
        Public Shared Function DescribeChanges(antes As DALIDENT.AnoLectivo, depois As DALIDENT.AnoLectivo) As String
            Dim lines As New List(Of String)
            For Each c In DALIDENT.AnoLectivo.Schema.Columns
                Dim a = antes.GetColumnValue(Of Object)(c.ColumnName)
                Dim d = depois.GetColumnValue(Of Object)(c.ColumnName)
                If Not Equals(a, d) Then lines.Add($"{c.ColumnName}: {a} -> {d}")
            Next
            Return String.Join(vbCrLf, lines)
        End Function

        ''' <summary>
        ''' The enrolment with its lines, grades, absences and vocational modules, as one table
        ''' (task of ApagaMatricula, read by Log/MatriculaApagadaComNotasEFaltas.vb): the columns
        ''' that repeat take the suffixes 1 (line), 2 (grade), 3 (absence) and 4 (module).
        ''' </summary>
        Public Sub GuardarHistoricoDaMatricula(idMatricula As Integer)
            Dim linha = DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName
            Dim q = "SELECT * FROM " & DALENSINOBASICO.Tables.Matricula &
                " LEFT JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName &
                " LEFT JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON " & linha & " = " & DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName &
                " LEFT JOIN " & DALENSINOBASICO.Tables.MatriculaFaltum & " ON " & linha & " = " & DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName &
                " LEFT JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaModuloVocacional & " ON " & linha & " = " & DALENSINOBASICO.LinhaMatriculaModuloVocacional.Fk_LinhaMatriculaColumn.QualifiedName &
                " WHERE " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " = @idMatricula"
            Using dt = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, q, MilaLia.Core.SQL.Parameter("idMatricula", idMatricula))
                SetLog("4B5E2BD4-6445-4649-A062-DE59FE383B02", dt)
            End Using
        End Sub
#End Region

        ''' <summary>
        ''' The abbreviation each school goes by in SIGE (its Sigla, the one the SIGE REST export
        ''' sends too), by school; schools without one are left out, so their classes go by name
        ''' alone. The Sigla does not change by school group or year, which the callers pass.
        ''' </summary>
        Public Function DaListaAbreviaturasEscolaSIGE(idEscola As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
            Return New DALIDENT.EscolasAgrupamentoCollection().Load().
                Where(Function(e) Not String.IsNullOrWhiteSpace(e.Sigla)).
                GroupBy(Function(e) e.Pk_EscolaAgrupamento).
                ToDictionary(Function(g) g.Key, Function(g) Trim(g.First().Sigla))
        End Function

    End Class
End Namespace
