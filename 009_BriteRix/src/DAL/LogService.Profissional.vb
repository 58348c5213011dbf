Imports SubSonic

Namespace DAL
    Partial Public Class LogService

        ''' <summary>
        ''' Logs a record as it stands (its XML as the description, as the adult-education
        ''' LogService.SetLog(Of T) writes one), under the task's id.
        ''' </summary>
        Public Sub SetLog(Of T As {RecordBase(Of T), New})(ByVal Tarefa As String, ByVal Registo As RecordBase(Of T), ByVal Utilizador As String, ByVal IP As String)
            Dim Descricao As String
            Try
                Descricao = Registo.ToXML
            Catch ex As Exception
                Descricao = ex.ToString
            End Try
            SaveLog(Tarefa, IP, Descricao, "", Nothing, Utilizador)
        End Sub

        ''' <summary>
        ''' Logs a guardian's stored data before it is changed (the record as SetLog writes it);
        ''' a guardian not stored yet has nothing to keep.
        ''' </summary>
        Public Sub SaveAlteracaoDadosEE(ByVal EE As EncarregadoEducacao, ByVal Utilizador As String, ByVal IP As String)
            If EE Is Nothing OrElse EE.IsNew Then Exit Sub
            SetLog(Of EncarregadoEducacao)("ALTEROU DADOS ENCARREGADO EDUCACAO", EE, Utilizador, IP)
        End Sub

    End Class
End Namespace
