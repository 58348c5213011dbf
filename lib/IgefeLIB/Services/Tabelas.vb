Imports MilaLia.Core.Shared
Imports Newtonsoft.Json

Namespace Services

    ''' <summary>A subject of IGeFE's table of subjects.</summary>
    Public Class Disciplina
        Public Property Codigo As Integer
        Public Property Designacao As String
        Public Property Ano As Integer
        Public Property TipoEnsino As String
    End Class

    ''' <summary>A school unit of the school network (rede escolar).</summary>
    Public Class UnidadeOrganica
        Public Property Identificador As String
        Public Property CodigoGIL As String
        Public Property Nome As String
        Public Property Ativa As Boolean
    End Class

    Public NotInheritable Class DisciplinasManager

        Private Sub New()
        End Sub

        ''' <summary>The subject of that code for the school year (ano) in the professional or regular table; Nothing when unknown.</summary>
        Public Shared Function GetDisciplina(codigo As Integer, ano As Integer, app As AppItem) As Disciplina
            Dim tipo = If(app = AppItem.Profissional, "profissional", "regular")
            Dim json = IgefeClient.GetJson($"disciplinas/{codigo}?ano={ano}&tipo={tipo}")
            Return If(String.IsNullOrEmpty(json), Nothing, JsonConvert.DeserializeObject(Of Disciplina)(json))
        End Function

    End Class

    Public Class RedeEscolarManager

        ''' <summary>The school units, only the active ones when apenasAtivas, filtered by name and code (none when "" and 0); Nothing when the service fails.</summary>
        Public Function ConsultaUnidadesOrganicasDetalhado(apenasAtivas As Boolean, nome As String, codigo As Integer) As List(Of UnidadeOrganica)
            Dim json = IgefeClient.GetJson($"redeescolar/unidadesorganicas?ativas={apenasAtivas.ToString().ToLowerInvariant()}&nome={Uri.EscapeDataString(If(nome, ""))}&codigo={codigo}")
            Return If(String.IsNullOrEmpty(json), Nothing, JsonConvert.DeserializeObject(Of List(Of UnidadeOrganica))(json))
        End Function

    End Class

End Namespace
