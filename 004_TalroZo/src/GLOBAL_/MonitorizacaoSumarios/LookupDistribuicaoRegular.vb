' Loads the professor assignments of one school year (optionally for one professor) with a single
' joined query over curriculum matrix, curricular offer, shift offer and class, and indexes them
' in memory so later checks need no database call. The constructor fills four dictionaries:
' assignments by professor, class, discipline, group, discipline type and shift number;
' assignments by their own id; assignments by professor and shift offer id; and matrix ids by
' class, discipline, group and type. Lookup methods rebuild the same "#"-joined keys and filter
' the stored periods by whether the given day falls between their start and end. State is written
' only in the constructor; the public methods just read it.
Imports System.Runtime.CompilerServices
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions

Namespace GLOBAL_.MonitorizacaoSumarios
    Public Class LookupDistribuicaoRegular

        ''' <summary>
        ''' One assignment period of a professor; the nullable members are Nothing when the source
        ''' value is absent or not meaningful, as decided in FromRow.
        ''' </summary>
        Public Class OfertaProfessorInfo
            Public Property Inicio As Date
            Public Property Fim As Date
            Public Property Fk_MotivoSubstituicao As Integer?
            Public Property IdOfertaProfessor As Integer
            Public Property IdProfessor As Integer
            Public Property IdOfertaProfessorSubstituido As Integer?
            Public Property DataAtribuicao As Date?
            Public Property IdOfertaTurno As Integer
            Public Sub New(inicio As Date, fim As Date, fkMotivoSubstituicao As Integer?, Optional idOfertaProfessor As Integer = 0, Optional idProfessor As Integer = 0, Optional idOfertaProfessorSubstituido As Integer? = Nothing, Optional dataAtribuicao As Date? = Nothing, Optional idOfertaTurno As Integer = 0)
                Me.Inicio = inicio
                Me.Fim = fim
                Me.Fk_MotivoSubstituicao = fkMotivoSubstituicao
                Me.IdOfertaProfessor = idOfertaProfessor
                Me.IdProfessor = idProfessor
                Me.IdOfertaProfessorSubstituido = idOfertaProfessorSubstituido
                Me.DataAtribuicao = dataAtribuicao
                Me.IdOfertaTurno = idOfertaTurno
            End Sub

            ''' <summary>
            ''' Column names for the primary key and shift offer are passed in by the caller, while
            ''' the other fields are read by fixed names that must match the query's columns. Start
            ''' and end are cut to the date so day comparisons ignore time.
            ''' </summary>
            Friend Shared Function FromRow(r As DataRow, colunaPk As String, colunaOfertaTurno As String) As OfertaProfessorInfo
                Dim fkMotivoSubstituicao = r.Try("Fk_MotivoSubstituicao", 0)
                ' Zero or negative reason ids, including a missing value read as 0, become
                ' Nothing, so callers test HasValue instead of comparing with 0.
                Dim motivoSubstituicao As Integer? = If(fkMotivoSubstituicao <= 0, Nothing, New Integer?(fkMotivoSubstituicao))
                Dim fkOfertaProfessorSubstituido = r.Try("Fk_OfertaProfessorSubstituido", 0)
                Dim ofertaProfessorSubstituido As Integer? = If(fkOfertaProfessorSubstituido <= 0, Nothing, New Integer?(fkOfertaProfessorSubstituido))
                Dim dtAtribuicao = r.Try("DataAtribuicao", Date.MinValue)
                ' Any date with year 1900 or earlier, including the Date.MinValue default, is
                ' treated as no assignment date; year 1901 is kept.
                Dim dataAtribuicao As Date? = If(dtAtribuicao.Year <= 1900, Nothing, New Date?(dtAtribuicao.Date))
                Return New OfertaProfessorInfo(r.Try("Inicio", Date.MinValue).Date, r.Try("Fim", Date.MinValue).Date, motivoSubstituicao, r.Try(colunaPk, 0), r.Try("Fk_Professor", 0), ofertaProfessorSubstituido, dataAtribuicao, r.Try(colunaOfertaTurno, 0))
            End Function

        End Class

        ''' <summary>
        ''' Key like "5#12#3#0#0#1"; a list because the same professor and class slot can hold
        ''' several periods, for example before and after a substitution.
        ''' </summary>
        Private _hash As New Dictionary(Of String, List(Of OfertaProfessorInfo))
        ''' <summary>
        ''' When several rows share the same class, discipline, group and type, the last row read
        ''' overwrites the earlier matrix id.
        ''' </summary>
        Private _hashMatrizCurricular As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Rows with id 0 are skipped; if the joins return an assignment more than once, the last
        ''' row read is the one kept.
        ''' </summary>
        Private _porId As New Dictionary(Of Integer, OfertaProfessorInfo)

        Private _porProfessorOfertaTurno As New Dictionary(Of String, List(Of OfertaProfessorInfo))
        ''' <summary>
        ''' A professor id of 0 or less loads every professor of the year.
        ''' </summary>
        Public Sub New(anoLetivo As Integer, Optional idProfessorOpcional As Integer = 0)
            Dim util As New UtilService
            ' The shift number is aliased as "Turno" and read under that name below; the left
            ' outer join keeps matrices with no discipline type correspondence.
            Dim q = DB.Select("DISTINCT " & OfertaProfessor.Columns.Fk_Professor, Turma.Columns.Pk_Turma, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, MatrizCurricular.Columns.Pk_MatrizCurricular, OfertaProfessor.Columns.Inicio, OfertaProfessor.Columns.Fim, OfertaProfessor.Columns.Fk_MotivoSubstituicao, OfertaProfessor.Columns.Pk_OfertaProfessor, OfertaProfessor.Columns.Fk_OfertaProfessorSubstituido, OfertaProfessor.Columns.DataAtribuicao, OfertaTurno.Columns.Numero & " Turno", OfertaTurno.Columns.Pk_OfertaTurno).
                    From(MatrizCurricular.Schema).
                    InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                    InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                    InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                    LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                    Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
                If idProfessorOpcional > 0 Then
                    q.And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessorOpcional)
                End If
                Dim dt = q.ExecuteDataSet.Tables(0)

                For Each r As DataRow In dt.Rows
                    Dim idProfessor = r.Try("Fk_Professor", 0)
                    Dim idTurma = r.Try("Pk_Turma", 0)
                    Dim idDisciplina = r.Try("Fk_Disciplina", 0)
                    Dim turno = r.Try("Turno", 0)
                    Dim idGrupo = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
                    Dim idTipoD = r.Try("Fk_TipoDisciplina", 0)
                    Dim idMatriz = r.Try("Pk_MatrizCurricular", 0)
                    ' One info object per row is shared by the three collections below, so all
                    ' indexes point to the same instance.
                    Dim i = OfertaProfessorInfo.FromRow(r, OfertaProfessor.Columns.Pk_OfertaProfessor, OfertaTurno.Columns.Pk_OfertaTurno)
                    ' The shift number is turned into text because the key is built from strings.
                    Dim key = GetKey(idProfessor, idTurma, idDisciplina, idGrupo, idTipoD, CStr(turno))
                    If Not _hash.ContainsKey(key) Then _hash(key) = New List(Of OfertaProfessorInfo)
                    _hash(key).Add(i)
                    If i.IdOfertaProfessor > 0 Then
                        _porId(i.IdOfertaProfessor) = i
                    End If

                    Dim keyPorOferta = GetKeyOfertaTurno(idProfessor, i.IdOfertaTurno)
                    If Not _porProfessorOfertaTurno.ContainsKey(keyPorOferta) Then _porProfessorOfertaTurno(keyPorOferta) = New List(Of OfertaProfessorInfo)
                    _porProfessorOfertaTurno(keyPorOferta).Add(i)

                    _hashMatrizCurricular(GetKeyMatriz(idTurma, idDisciplina, idGrupo, idTipoD)) = idMatriz
                Next
            End Sub
            ''' <summary>
            ''' The "#" separator keeps keys distinct, so ids 1 and 23 give "1#23" and ids 12 and 3
            ''' give "12#3".
            ''' </summary>
            Private Function GetKey(idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As String) As String
                Return String.Join("#", CStr(idProfessor), CStr(idTurma), CStr(idDisciplina), CStr(idGrupo), CStr(idTipoD), turno)
            End Function

        ''' <summary>
        ''' True when any stored period for the key covers the day; the time of day is dropped
        ''' before comparing.
        ''' </summary>
        Public Function TemDistribuicao(idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As Boolean

            Dim key = GetKey(idProfessor, idTurma, idDisciplina, idGrupo, idTipoD, CStr(turno))
            If Not _hash.ContainsKey(key) Then Return False
            Return _hash(key).Any(Function(x) dia.Date.IsBetween(x.Inicio, x.Fim))
        End Function


        ''' <summary>
        ''' Returns the first covering period in query row order, or Nothing when the key is unknown
        ''' or no period covers the day.
        ''' </summary>
        Public Function GetOfertaProfessorInfo(idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As OfertaProfessorInfo
            Dim key = GetKey(idProfessor, idTurma, idDisciplina, idGrupo, idTipoD, CStr(turno))
            If Not _hash.ContainsKey(key) Then Return Nothing
            Return _hash(key).FirstOrDefault(Function(x) dia.Date.IsBetween(x.Inicio, x.Fim))
        End Function
        ''' <summary>
        ''' Key for the professor and shift offer index, such as "5#40".
        ''' </summary>
        Private Shared Function GetKeyOfertaTurno(idProfessor As Integer, idOfertaTurno As Integer) As String
            Return idProfessor & "#" & idOfertaTurno
        End Function
        ''' <summary>
        ''' Nothing when the id was not loaded, for instance when the constructor was limited to
        ''' another professor.
        ''' </summary>
        Public Function GetOfertaProfessorPorId(idOfertaProfessor As Integer) As OfertaProfessorInfo
            Return _porId.Try(idOfertaProfessor, Nothing)

        End Function
        ''' <summary>
        ''' Looks up by the shift offer id directly instead of class, discipline, group, type and
        ''' shift number, then picks the first period covering the day.
        ''' </summary>
        Public Function GetOfertaProfessorInfoPorOfertaTurno(idProfessor As Integer, idOfertaTurno As Integer, dia As Date) As OfertaProfessorInfo
            Dim key = GetKeyOfertaTurno(idProfessor, idOfertaTurno)
            Dim l = _porProfessorOfertaTurno.Try(key, Nothing)
            If l Is Nothing Then Return Nothing
            Return l.FirstOrDefault(Function(x) dia.Date.IsBetween(x.Inicio, x.Fim))
        End Function


        ''' <summary>
        ''' The matrix key leaves out professor and shift, so every professor in the same class slot
        ''' maps to the same matrix.
        ''' </summary>
        Private Function GetKeyMatriz(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer) As String
            Return String.Join("#", CStr(idTurma), CStr(idDisciplina), CStr(idGrupo), CStr(idTipoD))
        End Function

        ''' <summary>
        ''' Returns 0 when no loaded row matched the key.
        ''' </summary>
        Public Function GetIdMatriz(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer) As Integer
            Dim key = GetKeyMatriz(idTurma, idDisciplina, idGrupo, idTipoD)
            Return _hashMatrizCurricular.Try(key, 0)
        End Function

    End Class


End Namespace
