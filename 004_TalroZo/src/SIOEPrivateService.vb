' Asks the private SIOE service for the reference periods of a worker record and turns the reply
' into readable lines. A client comes from SIOESyncProxy.CriaClientePrivado, and the call runs
' through Executar so the authorization header is attached. Every failure becomes text in the
' returned list instead of an exception. The client is always closed through Fechar.
Imports TalroZo.SIOEPrivateWebService

Public Class SIOEPrivateService

    '1.3 Devolver informacao sobre períodos de referência
    '--------------------------------------------------------------------------------------------------
    Public Shared Function ListPeriodosReferenciaFichaTrabalhador(clientKey As String, codigoSIOE As String, Optional apenasAbertos As Boolean = True, Optional usarAmbienteProducao As Boolean = False) As List(Of String)
        Dim cliente As SIOEServiceClient = SIOESyncProxy.CriaClientePrivado(usarAmbienteProducao, Nothing)
        ' The Version literal has the same value as SIOESyncProxy.VERSAO_CONTRATO.
        Dim request As New ListPeriodosReferenciaFichaTrabalhadorRequest With { _
            .ClientKey = clientKey, _
            .Version = "1.2", _
            .ApenasAbertos = apenasAbertos, _
            .CodigoSIOE = codigoSIOE _
        }
        Dim retorno As New List(Of String)
        Try
            ' The lambda runs inside Executar's operation scope, so the header set there applies
            ' to this call.
            Dim response = SIOESyncProxy.Executar(cliente.InnerChannel, usarAmbienteProducao, Function() cliente.ListPeriodosReferenciaFichaTrabalhador(request))
            ' A Nothing response, or a failed one with no Erros, adds nothing, and the caller gets
            ' an empty list.
            If response IsNot Nothing AndAlso response.Sucesso Then
                If response.PeriodosReferencia Is Nothing OrElse response.PeriodosReferencia.Length = 0 Then
                    retorno.Add("Sem periodos de referencia.")
                Else
                    For Each periodo In response.PeriodosReferencia
                        ' Each line gives the reference, the description, the state in brackets,
                        ' and the opening and closing dates as dd-MM-yyyy.
                        retorno.Add(String.Format("{0} - {1} ({2}) {3:dd-MM-yyyy} a {4:dd-MM-yyyy}", periodo.DataReferencia, periodo.Descricao, periodo.Estado, periodo.DataAbertura, periodo.DataEncerramento))
                    Next
                End If
            ElseIf response IsNot Nothing AndAlso response.Erros IsNot Nothing Then
                For Each erro In response.Erros
                    retorno.Add(String.Format("{0} - {1}", erro.Codigo, erro.Mensagem))
                Next
            End If
        Catch ex As ServiceModel.FaultException
            retorno.Add("FaultException: " + ex.Message)
        Catch ex As Exception
            ' Adds one line per exception in the inner chain, plus any certificate refusal text
            ' recorded on this thread.
            retorno.AddRange(SIOESyncProxy.DescreverErro(ex))
        Finally
            SIOESyncProxy.Fechar(cliente)
        End Try
        Return retorno
    End Function

End Class
