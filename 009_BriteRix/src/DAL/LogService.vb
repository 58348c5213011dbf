' Writes audit entries to the Log table and tells whether an entry of a given type exists. The
' first SaveLog builds and saves one Log record; the other writers compose a description and pass
' it to that overload. The grade and SASE-tier writers first return without logging when nothing
' changed. Their descriptions are runs of Name:value pairs, each ending in "; ".
Imports SubSonic

Namespace DAL
    Public Class LogService

#Region "Regista Logs"

        Public Sub SaveLog(ByVal TipoRegisto As String, ByVal IP As String, ByVal Descricao As String, ByVal NomeFicheiro As String, ByVal Ficheiro As Byte(), ByVal Utilizador As String)
            Dim L As New Log
            L.Ip = IP
            L.Tipo = TipoRegisto
            L.Descricao = Descricao
            L.NomeFicheiro = NomeFicheiro
            ' A null file leaves the Ficheiro column unset.
            If Ficheiro IsNot Nothing Then
                L.Ficheiro = Ficheiro
            End If

            ' Mid from position 1 keeps at most the first 50 characters of the user name passed to
            ' Save.
            L.Save(Mid(Utilizador, 1, 50))
        End Sub

        ''' <summary>
        ''' The same, for a change to one record: its key (a class, an enrolment, minutes, ...) ends the
        ''' description as " #key", since the log has no column of its own for it.
        ''' </summary>
        Public Sub SaveLog(ByVal TipoRegisto As String, ByVal IP As String, ByVal Descricao As String, ByVal NomeFicheiro As String, ByVal Ficheiro As Byte(), ByVal Utilizador As String, ByVal IDRegisto As Integer)
            SaveLog(TipoRegisto, IP, Descricao & " #" & IDRegisto, NomeFicheiro, Ficheiro, Utilizador)
        End Sub

        Public Sub SaveLogAlteracaoNotas(ByVal M As LinhaMatriculaModulo, ByVal NotaGravar As Double, ByVal DataNotaGravar As String, ByVal TipoRegisto As String, ByVal IP As String, ByVal Utilizador As String)
            ' An unsaved record has nothing stored to compare with, so nothing is logged for it.
            If Not M.IsNew Then
                Dim DataNotaGravada As String = ""
                ' A missing grade counts as 0 and a missing date as an empty string, so saving
                ' grade 0 with no date over an empty record logs nothing.
                Dim NotaGravada As Double = 0
                If M.NotaHasValue Then
                    NotaGravada = M.Nota
                End If
                If M.DataNotaHasValue Then
                    ' The stored date is compared as its short-date text, so DataNotaGravar must
                    ' use the same format or an unchanged date logs as a change.
                    DataNotaGravada = M.DataNota.ToShortDateString
                End If

                If NotaGravada = NotaGravar And DataNotaGravada = DataNotaGravar Then
                    Exit Sub
                End If

                ' For example, record 7 going from grade 12 to 15 gives "Alterou PK:7; ...
                ' NotaGravada:12; ... NotaParaGravar:15; ...".
                Dim Descricao As String = "Alterou PK:" & M.Pk_LinhaMatriculaModulo & "; "
                Descricao = Descricao & "FKLinhaMatricula:" & M.Fk_LinhaMatricula & "; "
                Descricao = Descricao & "FKDistribModulo:" & M.Fk_DistribuicaoModulo & "; "
                Descricao = Descricao & "NotaGravada:" & NotaGravada & "; "
                Descricao = Descricao & "DataGravada:" & DataNotaGravada & "; "
                Descricao = Descricao & "NotaParaGravar:" & NotaGravar & "; "
                Descricao = Descricao & "DataNotaParaGravar:" & DataNotaGravar & " "

                SaveLog(TipoRegisto, IP, Descricao, "", Nothing, Utilizador)
            End If
        End Sub

        ''' <summary>
        ''' Logs a change of the enrolment's SASE tier or family allowance tier, like SaveLogAlteracaoNotas
        ''' only when one of them changes; Sempre logs also an unchanged pair (the tier about to be removed).
        ''' </summary>
        Public Sub SaveLogAlteracaoEscalaoAse(ByVal EscalaoAseGravado As String, ByVal AbonoFamiliaGravado As Integer, ByVal EscalaoAseGravar As String, ByVal AbonoFamiliaGravar As Integer, ByVal M As Matricula, ByVal IP As String, ByVal Utilizador As String, ByVal TipoRegisto As String, ByVal Sempre As Boolean)
            ' Appending an empty string makes a null tier equal an empty one, so Nothing against
            ' "" counts as unchanged.
            If Not Sempre AndAlso (EscalaoAseGravado & "") = (EscalaoAseGravar & "") AndAlso AbonoFamiliaGravado = AbonoFamiliaGravar Then Exit Sub
            Dim Descricao As String = "Alterou PK:" & M.Pk_Matricula & "; "
            Descricao = Descricao & "EscalaoAseGravado:" & EscalaoAseGravado & "; "
            Descricao = Descricao & "AbonoFamiliaGravado:" & AbonoFamiliaGravado & "; "
            Descricao = Descricao & "EscalaoAseParaGravar:" & EscalaoAseGravar & "; "
            Descricao = Descricao & "AbonoFamiliaParaGravar:" & AbonoFamiliaGravar & " "
            SaveLog(TipoRegisto, IP, Descricao, "", Nothing, Utilizador)
        End Sub
#End Region

#Region "Verifica Se Existe Log"
        Public Function CheckLogExiste(ByVal Tipo As String) As Boolean
            ' Loads the first Log row with this Tipo; IsNew means none was found.
            Dim L As New Log(Log.Columns.Tipo, Tipo)

            If L.IsNew Then
                Return False
            Else
                Return True
            End If
        End Function
#End Region

    End Class
End Namespace
