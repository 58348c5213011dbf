Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' The enrolment renewal request of an enrolment, as the renewal print (RMAT) shows it: read from the renewal
    ''' tables (the general request and the 9th year's choices of course and subjects).
    ''' </summary>
    Public Class RenovacaoServiceNew

        ' The text that marks an improvement request in the request's remarks, as the print splits them.
        Private Const MarcaMelhoria As String = "Pedido de melhoria a: "

        ''' <summary>What the renewal print shows of a request (Id 0: the enrolment has none).</summary>
        Public Class DadosRenovacaoRMAT
            Public Property Id As Integer
            Public Property Escola1 As String
            Public Property Escola2 As String
            Public Property Escola3 As String
            Public Property Escola4 As String
            Public Property Escola5 As String
            Public Property EscolaTransferenciaTemIrmaos As Boolean
            Public Property EscolaTransferenciaIdadeIrmao As String
            Public Property EscolaTransferenciaAnoIrmao As String
            Public Property EscolaTransferenciaNomeEscola As String
            Public Property EscolaTransferenciaNomeIrmao As String
            Public Property TemEMR As Consulta.EMRStatus = Consulta.EMRStatus.NaoEscolheu
            Public Property EMRDescricao As String
            Public Property _6OfertaEscola As String
            Public Property _6LE As String
            Public Property _9Curso As String
            Public Property _9LE As String
            Public Property _9Especifica1 As String
            Public Property _9Especifica2 As String
            Public Property _9Especifica3 As String
            Public Property Observacoes As String
            Public Property DisciplinasReprovadas As New List(Of DisciplinaReprovada)
        End Class

        ''' <summary>A subject the student failed (melhoria: one he asked to improve).</summary>
        Public Class DisciplinaReprovada
            Public Property Disciplina As String
            Public Property melhoria As Boolean
        End Class

        ''' <summary>
        ''' The enrolment's renewal request: the general one (schools, siblings, moral education, the school's offer
        ''' and the foreign language) or the 9th year's (course, language and specific subjects), the remarks, and
        ''' the subjects asked to be improved (named in the remarks after "Pedido de melhoria a: ").
        ''' </summary>
        Public Function GetDadosRenovacaoParaRMAT(pkMatricula As Integer) As DadosRenovacaoRMAT
            Dim res As New DadosRenovacaoRMAT

            Dim r = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.RenovacaoMatricula.Schema) _
                    .Where(DALENSINOBASICO.RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                    .OrderDesc(DALENSINOBASICO.RenovacaoMatricula.Columns.Pk_RenovacaoMatricula) _
                    .ExecuteSingle(Of DALENSINOBASICO.RenovacaoMatricula)()
            Dim r9 = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.RenovacaoMatricula9ano.Schema) _
                     .Where(DALENSINOBASICO.RenovacaoMatricula9ano.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                     .OrderDesc(DALENSINOBASICO.RenovacaoMatricula9ano.Columns.Pk_RenovacaoMatricula9) _
                     .ExecuteSingle(Of DALENSINOBASICO.RenovacaoMatricula9ano)()

            If r IsNot Nothing Then
                res.Id = r.Pk_RenovacaoMatricula
                res.Escola1 = r.MudarEscola1 : res.Escola2 = r.MudarEscola2 : res.Escola3 = r.MudarEscola3
                res.Escola4 = r.MudarEscola4 : res.Escola5 = r.MudarEscola5
                res.EscolaTransferenciaTemIrmaos = r.TemIrmaosNasEscolasPretendidas
                res.EscolaTransferenciaIdadeIrmao = If(r.IdadeIrmao > 0, r.IdadeIrmao.ToString(), "")
                res.EscolaTransferenciaAnoIrmao = If(r.AnoEscolaridadeIrmao > 0, r.AnoEscolaridadeIrmao.ToString(), "")
                res.EscolaTransferenciaNomeEscola = r.NomeEscolaIrmaoFrequenta
                res.EscolaTransferenciaNomeIrmao = r.NomeIrmao
                res.TemEMR = CType(r.EMRStatus, Consulta.EMRStatus)
                res.EMRDescricao = r.EMRDesc
                res._6OfertaEscola = NomeDisciplina(r.IdOfertaComplementar)
                res._6LE = NomeDisciplina(r.Leii)
                res.Observacoes = r.Observacoes
            ElseIf r9 IsNot Nothing Then
                res.Id = r9.Pk_RenovacaoMatricula9
                res.Escola1 = r9.MudarEscola1 : res.Escola2 = r9.MudarEscola2 : res.Escola3 = r9.MudarEscola3
                res.Escola4 = r9.MudarEscola4 : res.Escola5 = r9.MudarEscola5
                res.EscolaTransferenciaTemIrmaos = r9.TemIrmaosNasEscolasPretendidas
                res.EscolaTransferenciaIdadeIrmao = If(r9.IdadeIrmao > 0, r9.IdadeIrmao.ToString(), "")
                res.EscolaTransferenciaAnoIrmao = If(r9.AnoEscolaridadeIrmao > 0, r9.AnoEscolaridadeIrmao.ToString(), "")
                res.EscolaTransferenciaNomeEscola = r9.NomeEscolaIrmaoFrequenta
                res.EscolaTransferenciaNomeIrmao = r9.NomeIrmao
                res.TemEMR = CType(r9.EMRStatus, Consulta.EMRStatus)
                res.EMRDescricao = r9.EMRDesc
                res.Observacoes = r9.Observacoes
            End If

            If r9 IsNot Nothing Then
                Dim curso As New DALENSINOBASICO.Curso(r9.Id_Curso)
                res._9Curso = If(curso.IsNew, r9.CursoPretendido, curso.Nome)
                res._9LE = r9.Le
                res._9Especifica1 = r9.Disc1
                res._9Especifica2 = r9.Disc2
                res._9Especifica3 = r9.Disc3
            End If

            res.DisciplinasReprovadas = DisciplinasMelhoria(res.Observacoes)
            Return res
        End Function

        ''' <summary>The subjects named after the improvement mark in the remarks ("A, B"), as improvement requests.</summary>
        Public Shared Function DisciplinasMelhoria(observacoes As String) As List(Of DisciplinaReprovada)
            Dim res As New List(Of DisciplinaReprovada)
            If String.IsNullOrEmpty(observacoes) Then Return res
            Dim i = observacoes.IndexOf(MarcaMelhoria, StringComparison.Ordinal)
            If i < 0 Then Return res
            For Each nome In observacoes.Substring(i + MarcaMelhoria.Length).Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                If nome.Trim() <> "" Then res.Add(New DisciplinaReprovada With {.Disciplina = nome.Trim(), .melhoria = True})
            Next
            Return res
        End Function

        Private Shared Function NomeDisciplina(idDisciplina As Integer) As String
            If idDisciplina <= 0 Then Return ""
            Return If(New DALENSINOBASICO.Disciplina(idDisciplina).NomeExtenso, "")
        End Function

    End Class
End Namespace
