Imports System.IO

Namespace Services

    ''' <summary>
    ''' Sends the staff files to IGeFE, either from a file on disk or as JSON text; mensagem receives the
    ''' service's reply.
    ''' </summary>
    Public Class PessoalManager

        ''' <summary>
        ''' Shared step under every JSON overload and under the file path. IgefeClient.Post catches
        ''' its own failures and returns "STATUS: ERRO" text instead of throwing, so mensagem is
        ''' always overwritten, either with the reply or with an error.
        ''' </summary>
        Private Shared Sub Enviar(operation As String, json As String, ByRef mensagem As String)
            mensagem = IgefeClient.Post(operation, json)
        End Sub

        ''' <summary>
        ''' Reads a whole file and posts its text. nome labels the result, so messages from several
        ''' files can be told apart.
        ''' </summary>
        Private Shared Sub EnviarFicheiro(operation As String, caminho As String, nome As String, ByRef mensagem As String)
            ' A missing path produces an error without calling the service. That message starts
            ' with "STATUS: ERRO - " followed by nome, while every other result from this method
            ' starts with nome.
            If Not File.Exists(caminho) Then
                mensagem = "STATUS: ERRO - " & nome & ": o ficheiro " & caminho & " não existe."
                Return
            End If
            ' An exception raised while reading the file is not caught here and reaches the
            ' caller.
            Enviar(operation, File.ReadAllText(caminho), mensagem)
            ' Example: nome "Recibos" and the reply "STATUS: OK" give "Recibos: STATUS: OK".
            mensagem = nome & ": " & mensagem
        End Sub

        Public Sub EnviarPessoas(caminho As String, nome As String, ByRef mensagem As String)
            EnviarFicheiro("pessoal/pessoas", caminho, nome, mensagem)
        End Sub

        ''' <summary>
        ''' The JSON overloads skip both the file check and the nome prefix, so mensagem is the bare
        ''' service reply.
        ''' </summary>
        Public Sub EnviarPessoas(json As String, ByRef mensagem As String)
            Enviar("pessoal/pessoas", json, mensagem)
        End Sub

        Public Sub EnviarRecibos(caminho As String, nome As String, ByRef mensagem As String)
            EnviarFicheiro("pessoal/recibos", caminho, nome, mensagem)
        End Sub

        Public Sub EnviarRecibos(json As String, ByRef mensagem As String)
            Enviar("pessoal/recibos", json, mensagem)
        End Sub

        Public Sub EnviarAssiduidade(caminho As String, nome As String, ByRef mensagem As String)
            EnviarFicheiro("pessoal/assiduidade", caminho, nome, mensagem)
        End Sub

        Public Sub EnviarAssiduidade(json As String, ByRef mensagem As String)
            Enviar("pessoal/assiduidade", json, mensagem)
        End Sub

        Public Sub EnviarTempoServico(caminho As String, nome As String, ByRef mensagem As String)
            EnviarFicheiro("pessoal/temposervico", caminho, nome, mensagem)
        End Sub

        Public Sub EnviarTempoServico(json As String, ByRef mensagem As String)
            Enviar("pessoal/temposervico", json, mensagem)
        End Sub

        ''' <summary>With substituir, the file replaces the end-of-duties records sent before for the same period.</summary>
        Public Sub EnviarCessacaoFuncoes(caminho As String, nome As String, substituir As Boolean, ByRef mensagem As String)
            ' Only this file overload can ask for replacement. With substituir True the operation
            ' becomes "pessoal/cessacaofuncoes?substituir=true". With False it is the plain path
            ' that the JSON overload also uses.
            EnviarFicheiro("pessoal/cessacaofuncoes" & If(substituir, "?substituir=true", ""), caminho, nome, mensagem)
        End Sub

        Public Sub EnviarCessacaoFuncoes(json As String, ByRef mensagem As String)
            Enviar("pessoal/cessacaofuncoes", json, mensagem)
        End Sub

    End Class

End Namespace
