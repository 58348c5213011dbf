' Keeps the list of evaluation intervals for each school year in model storage, and pushes changes
' to the copies of those intervals held in each class's evaluation configuration. Creating and
' updating check that names are unique within the year; on a clash they return a message instead
' of saving, and an empty string means success. Intervals are matched by GUID. Removal from
' classes first asks the evaluations API whether any class has evaluations in the interval, and
' only then removes it everywhere. Each method works on either the year list or the per-class
' copies, never both.
Imports TalroZo.EnsinoBasico.ConfiguracaoEscola
Imports System.Collections.Generic
Imports InovarDal
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic

Namespace EnsinoBasico.ConfiguracaoEscola
    Public Class GestorDeIntervalosDeAvaliacao
        Implements IGestorDeIntervalosDeAvaliacao

        Public Sub New()

        End Sub


        ''' <summary>
        ''' There is one stored list per school year; for example, anoLectivo 7 gives
        ''' "IntervalosAvaliacoes::7".
        ''' </summary>
        Private Function GetKey(ByVal anoLectivo As Integer) As String
            Return String.Join("::", New Object() {"IntervalosAvaliacoes", anoLectivo})
        End Function

        ''' <summary>
        ''' Retorna todos intervalos criados
        ''' </summary>
        Public Function DaTodosIntervalos(ByVal anoLetivo As Integer) As System.Collections.Generic.List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) Implements IGestorDeIntervalosDeAvaliacao.DaTodosIntervalos
            ' A missing entry yields an empty list instead of Nothing, so callers can iterate it
            ' directly.
            Dim list As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) = NewModelPersistence.DeSerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(GetKey(anoLetivo))

            If list Is Nothing Then
                Return New List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo)
            Else
                Return list
            End If
        End Function

        Public Function CriaIntervalo(ByVal config As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) As String Implements IGestorDeIntervalosDeAvaliacao.CriaIntervalo
            Dim list As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) = NewModelPersistence.DeSerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(GetKey(config.AnoLectivo))
            Dim newList As New List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo)

            If list IsNot Nothing Then
                newList = list
            End If

            ' Uniqueness is checked by name within the year only. The GUID isn't checked, so the
            ' new interval is appended exactly as given.
            Dim intervaloAExistir As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo =
              newList.Find(Function(x) x.NomeIntervalo = config.NomeIntervalo And x.AnoLectivo = config.AnoLectivo)

            If intervaloAExistir IsNot Nothing Then
                ' On a name clash nothing is saved, and this message is returned for display.
                Return "Já existe um intervalo com esta designação!"
            End If

            newList.Add(config)

            NewModelPersistence.SerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(newList, GetKey(config.AnoLectivo))

            ' An empty string tells the caller the save succeeded.
            Return ""
        End Function

        Public Sub ApagaIntervalo(ByVal config As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) Implements IGestorDeIntervalosDeAvaliacao.ApagaIntervalo
            Dim list As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) = NewModelPersistence.DeSerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(GetKey(config.AnoLectivo))
            Dim newList As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) = list

            ' Matching is by GUID only. If no stored interval has that GUID, the method exits
            ' without writing.
            Dim sp As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo =
              newList.Find(Function(x) x.GUID = config.GUID)

            If sp Is Nothing Then
                Exit Sub
            End If

            newList.Remove(sp)

            NewModelPersistence.SerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(newList, GetKey(config.AnoLectivo))
        End Sub

        ''' <summary>
        ''' Update a um intervalo de avaliação existente
        ''' </summary>
        Public Function UpdateIntervalo(ByVal i As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) As String Implements IGestorDeIntervalosDeAvaliacao.UpdateIntervalo
            Dim list As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) = NewModelPersistence.DeSerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(GetKey(i.AnoLectivo))
            Dim newList As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) = list

            ' The update is blocked only when a different interval (another GUID) in the same year
            ' already uses the name. An interval keeping its own name passes.
            Dim sp As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo =
             newList.Find(Function(x) x.NomeIntervalo = i.NomeIntervalo And x.AnoLectivo = i.AnoLectivo And
                                  x.GUID <> i.GUID)

            If sp IsNot Nothing Then
                Return "Já existe um intervalo com esta designação!"
            End If

            ' Replacing works by removing every entry with this GUID and then appending, so the
            ' updated interval moves to the end. For example, updating A in [A,B,C] gives [B,C,A].
            ' If the GUID wasn't stored yet, the interval is simply added.
            newList.RemoveAll(Function(x) x.GUID = i.GUID)
            newList.Add(i)

            NewModelPersistence.SerializeModel(Of List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo))(newList, GetKey(i.AnoLectivo))

            Return ""
        End Function

        ''' <summary>
        ''' Apaga um intervalo de uma config turma avaliação
        ''' </summary>
        Public Function DeleteIntervaloNasTurmas(ByVal i As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) As String Implements IGestorDeIntervalosDeAvaliacao.DeleteIntervaloNasTurmas
            Dim ds As New DadosExtraTurmaService
            ' Loads all classes of the interval's school year; each class holds its own
            ' ConfigTurmaAvaliacao with copies of the intervals.
            Dim tc As DALENSINOBASICO.TurmaCollection = New DALENSINOBASICO.TurmaCollection().Where(DALENSINOBASICO.Turma.Columns.AnoLectivo, i.AnoLectivo).Load

            ' The first pass only checks. If any class using the interval has evaluations in it,
            ' the method returns before anything changes, so no class is left with the interval
            ' removed while others still have it.
            For Each t As DALENSINOBASICO.Turma In tc
                Dim cta = ds.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(t.Pk_Turma)
                Dim sp As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo =
                      cta.Intervalos.Find(Function(x) x.GUID = i.GUID)

                If sp IsNot Nothing Then
                    Dim somethingisThere As Boolean = Me.VerificaIntervaloTurmaComAvaliacoes(t.Pk_Turma, i)
                    If somethingisThere Then
                        Return "Existem turmas com avaliações a este intervalo!"
                    End If
                End If
            Next

            ' The second pass reloads each class's configuration, removes the interval by GUID,
            ' and saves only the classes that had it.
            For Each t As DALENSINOBASICO.Turma In tc
                Dim cta = ds.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(t.Pk_Turma)
                Dim sp As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo =
                      cta.Intervalos.Find(Function(x) x.GUID = i.GUID)

                If sp Is Nothing Then
                    Continue For
                End If

                cta.Intervalos.Remove(sp)
                ds.Set(t.Pk_Turma, cta, "", "")
            Next

            ' Only the class copies change here; the year list is changed separately by
            ' ApagaIntervalo.
            Return ""
        End Function

        ''' <summary>
        ''' Atualiza um intervalo nas config turma avaliação
        ''' </summary>
        Public Sub UpdateIntervaloNasTurmas(ByVal i As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) Implements IGestorDeIntervalosDeAvaliacao.UpdateIntervaloNasTurmas
            Dim ds As New DadosExtraTurmaService
            Dim tc As DALENSINOBASICO.TurmaCollection = New DALENSINOBASICO.TurmaCollection().Where(DALENSINOBASICO.Turma.Columns.AnoLectivo, i.AnoLectivo).Load

            For Each t As DALENSINOBASICO.Turma In tc
                Dim cta = ds.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(t.Pk_Turma)
                Dim sp As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo =
                      cta.Intervalos.Find(Function(x) x.GUID = i.GUID)

                If sp Is Nothing Then
                    Continue For
                End If

                ' Only the name, short name, start and end are copied into the class's interval;
                ' its other fields keep their values.
                sp.NomeIntervalo = i.NomeIntervalo
                sp.NomeIntervaloReduzido = i.NomeIntervaloReduzido
                sp.Inicio = i.Inicio
                sp.Termo = i.Termo
                ' Each class that holds the interval is saved on its own; classes without it are
                ' left untouched.
                ds.Set(t.Pk_Turma, cta, "", "")
            Next

        End Sub

        Public Function VerificaIntervaloTurmaComAvaliacoes(ByVal idTurma As Integer, ByVal i As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) As Boolean Implements IGestorDeIntervalosDeAvaliacao.VerificaIntervaloTurmaComAvaliacoes

            ' Collects the distinct curricular offer ids of the class, which scope the evaluations
            ' check.
            Dim aPCsCursos As IEnumerable(Of Integer) = New DALENSINOBASICO.OfertaCurricularCollection().Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, idTurma).Load.Distinct(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular)

            Dim avaliacoesApp As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.Shared.AppItem.InovarAlunos)
            ' Returns True when the evaluations API reports evaluations for this interval's GUID
            ' in any of those offers.
            Return avaliacoesApp.ExisteAvaliacoes(i.GUID, aPCsCursos)
        End Function

    End Class

End Namespace
