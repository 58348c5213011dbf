' Builds the list of absence types offered to the user from the MISI absence-type table. Each
' entry gets a display letter ("F" plus the type's letter, except type 6, which keeps its bare
' letter) and an enabled flag. Which types are removed depends on lesson, professional and
' recurrent context. A cargo context adds a presence entry (id 99, letter "P"). TryGetTiposFaltas
' additionally drops type 4, while TryGetTiposFaltasComEstado keeps it, enabled only when
' isFJEnabled is set.
Imports InovarDal.DALMISI
Imports TalroZo.AppServices.Models

Namespace AppServices.GalmelioApp
Public Class FaltasTipos

    Public Shared Function TryGetTiposFaltas(isAula As Boolean, isCargo As Boolean, isProfissional As Boolean, isFJEnabled As Boolean, isRecorrente As Boolean) As ValidationResult(Of List(Of TipoFalta))
        Dim v As ValidationResult(Of List(Of TipoFalta)) = TryGetTiposFaltasComEstado(isAula, isCargo, isProfissional, isFJEnabled, isRecorrente)
        ' ResultObject is never Nothing here, because the failure path below also returns an empty
        ' list.
        v.ResultObject.RemoveAll(Function(x) x.Tipo = 4) 'a falta DISCIPLINAR só é aplicável ao estatuto do aluno
        Return v
    End Function

    Public Shared Function TryGetTiposFaltasComEstado(isAula As Boolean, isCargo As Boolean, isProfissional As Boolean, isFJEnabled As Boolean, isRecorrente As Boolean) As ValidationResult(Of List(Of TipoFalta))
        Try

            Dim lista As New List(Of TipoFalta)
            Dim tiposFaltas As List(Of TipoFaltum) = GLOBAL_.MISI.TipoFaltas.GetTiposFaltas().ToList

            ' Type 6 is removed outside lessons and in the professional context. Recurrent mode
            ' removes types 5 and 6 on the next line.
            If Not isAula OrElse isProfissional Then tiposFaltas.RemoveAll(Function(x) x.TipoFalta = 6) ''está em avaliação o novo tipo de falta Q, resta aguardar))
            If isRecorrente Then tiposFaltas.RemoveAll(Function(x) MilaLia.Core.Extensions.Collections.Lists.IsIn(x.TipoFalta, 6, 5))

            For Each t In tiposFaltas
                Dim letra As String = "F" & t.Letra
                Dim estado As Boolean = True

                If (t.TipoFalta = 4) Then
                    estado = isFJEnabled
                ElseIf (t.TipoFalta = 6) Then
                    letra = t.Letra
                End If

                lista.Add(New TipoFalta(t.TipoFalta, t.Descricao, letra, estado))
            Next
            If isCargo Then lista.Add(New TipoFalta(99, "Presença", "P", True))

            Return ValidationResult(Of List(Of TipoFalta)).ValidResult(lista)
        Catch ex As Exception
            Return ValidationResult(Of List(Of TipoFalta)).NotValidResult(ex.Message, New List(Of TipoFalta))
        End Try
    End Function


End Class
End Namespace
