''' <summary>
''' Holds one worker's record as a tree of nested models, where each nested class stores raw codes
''' and exposes Get methods that turn them into Portuguese display text. The constructor fills every
''' single-object property and the lists start empty through their initializers, so a new instance
''' has no Nothing properties. Formatting of NIFs and the birth month/year is handed to SIOEService,
''' with each model passing its own nationality sigla. No call order is required beyond
''' construction.
''' </summary>
Public Class TrabalhadorModel
    Public Property DataReferencia As String
    Public Property Dados As DadosModel
    Public Property DocumentoIdentificacao As DocumentoIdentificacaoModel
    Public Property Morada As MoradaModel
    Public Property HabilitacoesLiterarias As New List(Of HabilitacoesLiterariasModel)()
    Public Property ProtecaoSocial As New List(Of ProtecaoSocialModel)()
    Public Property IncapacidadePorMotivoDeficienciaOuDoencaCronica As IncapacidadePorMotivoDeficienciaOuDoencaCronicaModel
    Public Property AntiguidadeTempoServico As AntiguidadeTempoServicoModel

    ''' <summary>
    ''' DataReferencia starts as an empty string and each sub-model as a fresh instance, so callers
    ''' can set nested properties straight after New without creating them first.
    ''' </summary>
    Public Sub New()
        DataReferencia = ""
        Dados = New DadosModel()
        DocumentoIdentificacao = New DocumentoIdentificacaoModel()
        Morada = New MoradaModel()
        IncapacidadePorMotivoDeficienciaOuDoencaCronica = New IncapacidadePorMotivoDeficienciaOuDoencaCronicaModel()
        AntiguidadeTempoServico = New AntiguidadeTempoServicoModel()
    End Sub

    Public Class DadosModel
        Public Property NIF As String
        Public Property Nome As String
        Public Property Sexo As String
        Public Property DataNascimento As Date?
        Public Property Nacionalidade As SIOEService.Nacionalidade

        ''' <summary>
        ''' A blank or Nothing value gives "", a trimmed "M" in any case gives "Masculino", and any
        ''' other non-blank value, for example "X", falls through to "Feminino".
        ''' </summary>
        Public Function GetDescricaoSexo() As String
            If (String.IsNullOrWhiteSpace(Sexo)) Then
                Return ""
            End If

            Return If(Trim(Sexo).ToUpper() = "M", "Masculino", "Feminino")
        End Function

        Public Function GetDataNascimento() As String
            Return SIOEService.ToMesAnoStr(DataNascimento)
        End Function

        Public Function GetNacionalidade() As String
            Return Nacionalidade.Nacionalidade
        End Function

        Public Function GetNIF() As String
            Return SIOEService.GetNIF(NIF, Nacionalidade.Sigla)
        End Function
    End Class

    Public Class DocumentoIdentificacaoModel
        Public Property Id As Integer
        Public Property Numero As String

        ''' <summary>
        ''' Only ids 6 and 3 have names; any other id, including the 0 of a freshly built instance,
        ''' gives "Outro".
        ''' </summary>
        Public Function GetTipo() As String
            Select Case Id
                Case 6
                    Return "Cartão de Cidadão"
                Case 3
                    Return "Passaporte"
                Case Else
                    Return "Outro"
            End Select
        End Function
    End Class

    Public Class MoradaModel
        Public Property DistritoOuIlha As String
        Public Property Municipio As String
        Public Property Freguesia As String
    End Class

    Public Class HabilitacoesLiterariasModel
        ''' <summary>
        ''' These are shared and settable, so changing one affects the comparison for every instance
        ''' at once.
        ''' </summary>
        Public Shared Property CodigoGrupo100 As String = "100"
        Public Shared Property CodigoGrupo110 As String = "110"
        Public Shared Property CodigoGrupo120 As String = "120"
        Public Property IsDocente As Boolean
        Public Property NIF As String
        Public Property CodFormacao As Integer
        Public Property Grupo As String
        Public Property DataObtencao As String
        Public Property Curso As String
        Public Property SiglaNacionalidade As String
        Public Property CodigoME As Integer?

        ''' <summary>
        ''' The order of checks decides the result: non-docentes and the formation codes listed
        ''' below return "Área desconhecida" before Grupo is read, and "100" must be tested before
        ''' the "1" prefix rule, which it would otherwise match.
        ''' </summary>
        Function GetDescricaoGrupo() As String
            If (Not IsDocente) Then
                Return "Área desconhecida"
            End If

            Select Case CodFormacao
                Case 12, 11, 10, 9, 8, 6, 23
                    Return "Área desconhecida"
            End Select

            ' A Grupo of "0" is treated like a blank one and gives an empty string rather than
            ' "Área desconhecida".
            If (String.IsNullOrWhiteSpace(Grupo) OrElse Grupo = "0") Then
                Return ""
            End If

            If (Grupo = CodigoGrupo100) Then
                Return "Formação de educadores de infância"
            End If

            ' For example Grupo "110" or "250" lands here, while "300" goes on to the
            ' specialist-technician test.
            If (Grupo.StartsWith("1") OrElse Grupo.StartsWith("2")) Then
                Return "Formação de professores de áreas disciplinares não específicas"
            End If

            ' IsDocente is already known to be True at this point, and a missing CodigoME is
            ' passed as 0.
            If (SIOEService.IsTecnicoEspecializado(IsDocente, Grupo, CodigoME.GetValueOrDefault(0)) AndAlso Not String.IsNullOrWhiteSpace(Curso)) Then
                ' Matching lowercases and trims, so " Terapia da Fala " maps to "Terapia e
                ' reabilitação", but an unmatched Curso is returned unchanged, with its original
                ' case and spaces.
                Select Case Trim(Curso.ToLower())
                    Case "terapia da fala", "terapêutica da fala", "reabilitação psicomotora"
                        Return "Terapia e reabilitação"
                End Select
                Return Curso
            End If

            Return "Formação de professores de áreas disciplinares específicas"
        End Function

        Public Function GetNIF() As String
            Return SIOEService.GetNIF(NIF, SiglaNacionalidade)
        End Function

        ''' <summary>
        ''' Several codes share one level, for example 1, 16, 17, 18 and 22 are all "Licenciatura ou
        ''' equivalente"; an unknown code gives String.Empty rather than "Outro".
        ''' </summary>
        Public Function GetGrau() As String
            Select Case CodFormacao
                Case 12
                    Return "Inferior ao 1.º Ciclo do Ensino Básico"
                Case 11
                    Return "1.º Ciclo do Ensino Básico"
                Case 10
                    Return "2.º Ciclo do Ensino Básico"
                Case 9
                    Return "3.º Ciclo do Ensino Básico"
                Case 8
                    Return "Ensino Secundário (12.º ano via geral)"
                Case 99
                    Return "Ensino Secundário via profissionalizante"
                Case 6, 23
                    Return "Ensino Pós Secundário não Superior"
                Case 7
                    Return "Técnico Superior Profissional"
                Case 2, 19, 20, 21, 24
                    Return "Bacharelato ou equivalente"
                Case 1, 16, 17, 18, 22
                    Return "Licenciatura ou equivalente"
                Case 3, 4, 13, 14, 15
                    Return "Mestrado ou equivalente"
                Case 5
                    Return "Doutoramento ou equivalente"
                Case Else
                    Return String.Empty
            End Select
        End Function
    End Class

    Public Class ProtecaoSocialModel
        Public Property NIF As String
        Public Property RegimeReformaProtecaoSocialAplicado As String
        Public Property NumeroBeneficiario As String
        Public Property SiglaNacionalidade As String

        ''' <summary>
        ''' Only "CGA" and "SS" are named; any other value, including Nothing, reaches the final
        ''' "Outro".
        ''' </summary>
        Public Function GetDescricaoRegimeReformaProtecaoSocialAplicado() As String
            Select Case RegimeReformaProtecaoSocialAplicado
                Case "CGA"
                    Return "Regime de proteção social convergente / CGA"
                Case "SS"
                    Return "Regime geral de segurança social"
            End Select

            Return "Outro"
        End Function

        Public Function GetNIF() As String
            Return SIOEService.GetNIF(NIF, SiglaNacionalidade)
        End Function
    End Class

    Public Class IncapacidadePorMotivoDeficienciaOuDoencaCronicaModel
        Public Property PessoaComDeficiencia As String
        Public Property GrauIncapacidade As Integer?

        Public Function GetDescricaoPessoaComDeficiencia() As String
            ' Only a value equal to "S" gives "Sim"; Nothing, "N" or any other text gives "Não".
            Return If(PessoaComDeficiencia = "S", "Sim", "Não")
        End Function

        Public Function GetGrauIncapacidade() As String
            ' GetValueOrDefault returns 0 for a missing grade, so reaching the Format call
            ' guarantees a value; for example grade 60 with flag "S" gives "60%", and a Nothing
            ' flag with grade 60 also gives "60%".
            If (GrauIncapacidade.GetValueOrDefault() = 0 OrElse PessoaComDeficiencia = "N") Then
                Return ""
            End If

            Return String.Format("{0}%", GrauIncapacidade.Value)
        End Function
    End Class

    ''' <summary>
    ''' Years, months and the update date are kept as text, and nothing in this class parses or
    ''' checks them.
    ''' </summary>
    Public Class AntiguidadeTempoServicoModel
        Public Property Anos As String
        Public Property Meses As String
        Public Property DataAtualizacaoAntiguidadeAP As String
    End Class
End Class
