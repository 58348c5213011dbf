Namespace DAL
    Partial Public Class MatriculaService

        ''' <summary>
        ''' Enrols a student in a vocational class from a request made outside the class's enrolment map (the
        ''' yearly renewal, RenovacaoMatriculaProVoc): the guardian given becomes the enrolment's guardian, and the
        ''' enrolment gets one line per curricular offer of the class (shift 1) with its module lines, as
        ''' GravaMatriculaAlunoNaTurma writes them. A student already enrolled in the class keeps his enrolment.
        ''' The numeric options passed 0 leave the enrolment's own defaults; the only caller passes blanks for
        ''' dadosExtra and idTurmaOrigem, which no file shows being stored, and ip is already in byWho. Returns the
        ''' enrolment's id.
        ''' </summary>
        Public Function SaveMatriculaAluno_FromExternal(idAluno As Integer, numeroProcesso As Integer, idTurma As Integer,
                                                        tipoEE As Integer, nomeEE As String, moradaEE As String, idCodigoPostalEE As Integer,
                                                        telefoneEE As String, telemovelEE As String, emailEE As String, observacoes As String,
                                                        escalaoAbonoFamilia As Integer, despacho50_2005 As Integer, zona As Integer,
                                                        fkAverbamento As Integer, fkSituacaoDaMatricula As Integer, numeroOrdemTurma As Integer,
                                                        nifEE As Integer, idEncarregadoEducacao As Integer, idContratoME As Integer,
                                                        byWho As String, escalaoAse As String, extra As String, dadosExtra As String,
                                                        idTurmaOrigem As Integer, ip As String) As Integer
            Dim utilizador = Mid(byWho, 1, 50)
            Dim existente = DaIDMatriculaAluno(idAluno, idTurma)
            If existente > 0 Then Return existente

            Dim T As New Turma(idTurma)

            ' The guardian: the one given by id, else a new record with the data given (none when no name).
            Dim pkEE = idEncarregadoEducacao
            If pkEE = 0 AndAlso Not String.IsNullOrWhiteSpace(nomeEE) Then
                Dim ee As New EncarregadoEducacao()
                ee.Tipo = tipoEE
                ee.Nome = nomeEE
                ee.Residencia = moradaEE
                If idCodigoPostalEE > 0 Then ee.Fk_CodigoPostal = idCodigoPostalEE
                ee.Telefone = telefoneEE
                ee.Telemovel = telemovelEE
                ee.Email = emailEE
                If nifEE > 0 Then ee.Nif = nifEE
                ee.Save(utilizador)
                pkEE = ee.Pk_EncarregadoEducacao
            End If

            Dim M As New Matricula()
            M.Fk_Aluno = idAluno
            M.EncarregadoEducacao = pkEE
            M.Despacho50_2005 = despacho50_2005
            M.MatriculaActiva = True
            M.DataMatricula = DateTime.Now.Date
            M.ExportarMISI = True
            M.ExportarParaFSE = T.ExportarFSEHasValue AndAlso T.ExportarFSE
            M.NumeroOrdemTurma = If(numeroOrdemTurma > 0, numeroOrdemTurma, numeroProcesso)
            If escalaoAbonoFamilia > 0 Then M.EscalaoAbonoFamilia = escalaoAbonoFamilia
            If Not String.IsNullOrWhiteSpace(escalaoAse) Then M.EscalaoAse = escalaoAse
            If zona > 0 Then M.Zona = zona
            If fkAverbamento > 0 Then M.Fk_Averbamento = fkAverbamento
            If fkSituacaoDaMatricula > 0 Then M.Fk_SituacaoDaMatricula = fkSituacaoDaMatricula
            If idContratoME > 0 Then M.Fk_ContratoME = idContratoME
            If Not String.IsNullOrEmpty(observacoes) Then M.Observacoes = observacoes
            If Not String.IsNullOrEmpty(extra) Then M.Extra = extra
            M.Save(utilizador)

            ' One line per curricular offer of the class, in shift 1, with its module lines at grade 0.
            Dim ofertas = DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular).From(OfertaCurricular.Schema) _
                          .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)
            For Each R As DataRow In ofertas.Rows
                Dim idOferta = CInt(R.Item(OfertaCurricular.Columns.Pk_OfertaCurricular))
                Dim LM As New LinhaMatricula()
                LM.Fk_Matricula = M.Pk_Matricula
                LM.Fk_OfertaTurno = DaIdOfertaTurno(idOferta, 1)
                LM.Fk_SituacaoMatricula = 1
                LM.ClassificacaoFinal = 0
                LM.Save(utilizador)

                Dim modulos = DB.Select(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).From(DistribuicaoModulo.Schema) _
                              .Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(idOferta).ExecuteDataSet().Tables(0)
                For Each RM As DataRow In modulos.Rows
                    Dim LNM As New LinhaMatriculaModulo(0)
                    LNM.Fk_LinhaMatricula = LM.Pk_LinhaMatricula
                    LNM.Fk_DistribuicaoModulo = CInt(RM.Item(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo))
                    LNM.ProvaRecuperacao = False
                    LNM.NotaPorEquivalencia = False
                    LNM.Nota = 0
                    LNM.Save(utilizador)
                Next
            Next

            Return M.Pk_Matricula
        End Function

    End Class
End Namespace
