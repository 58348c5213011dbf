''' <summary>
''' The enrolment renewal form: student, guardian, updated data, choices for the next year, consents, with the sections of a questionnaire added by the caller.
''' </summary>
Partial Public Class EBBM00
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows.
    ''' </summary>
    Public Class Formula
        ''' <summary>
        ''' The leaving fields (Acompanhado, Furos, HoraAlmoco, Intervalos, Livre, UltimoTempo)
        ''' share their names with the Suprime_ flags of SubAutorizacaoSaidaDaEscola.Formula.
        ''' </summary>
        Public Property Acompanhado As String
        ''' <summary>
        ''' Boolean fields never read as blank: False becomes "False" in SetVisibilidade, so a
        ''' detail text box bound to one stays visible whatever its value.
        ''' </summary>
        Public Property Alemao As Boolean
        Public Property AnoAnterior As String
        Public Property AnoEscolaridadeIrmao As String
        Public Property AnoLectivo As String
        Public Property AnoLectivoSeguinte As String
        Public Property AnoSeguinte As String
        Public Property BoletimNoTitulo As Boolean
        Public Property CodigoPostal As String
        Public Property Comentario As String
        ''' <summary>
        ''' Starts as an empty list, so a caller that adds no consent still hands the report a list
        ''' rather than Nothing.
        ''' </summary>
        Public Property ConsentimentosEE As List(Of Relatorios.Profissional.SubConsentimentos.Consentimento) = New List(Of Relatorios.Profissional.SubConsentimentos.Consentimento)
        Public Property Curso10Ano1 As String
        Public Property DataNascimento As String
        Public Property DataNascimentoEE As String
        Public Property DataValidade As String
        Public Property DataValidadeAct As String
        Public Property Disciplina1 As String
        Public Property Disciplina2 As String
        Public Property Disciplina3 As String
        ''' <summary>
        ''' Also starts empty; each item is a Formula.Disciplina, one line of the subjects listing.
        ''' </summary>
        Public Property DisciplinasDesejadasSecundario As List(Of Formula.Disciplina) = New List(Of Formula.Disciplina)
        Public Property EFinanciado As Boolean
        Public Property EMRC As Boolean
        Public Property Email As String
        Public Property EmailAlunoAct As String
        Public Property EmailEE As String
        Public Property EnquadramentoEE As String
        Public Property EscolaIrmao As String
        Public Property Espanhol As Boolean
        ''' <summary>
        ''' Held as raw bytes; SetVisibilidade looks only at text boxes, so a picture bound to this
        ''' field is not hidden when it is Nothing.
        ''' </summary>
        Public Property Foto As Byte()
        Public Property Frances As Boolean
        Public Property Furos As String
        ''' <summary>
        ''' The general lunch time and one per weekday, Segunda to Sabado, all kept as the text to
        ''' print; a blank one in a detail text box is hidden by SetVisibilidade.
        ''' </summary>
        Public Property HoraAlmoco As String
        Public Property HoraAlmocoQuarta As String
        Public Property HoraAlmocoQuinta As String
        Public Property HoraAlmocoSabado As String
        Public Property HoraAlmocoSegunda As String
        Public Property HoraAlmocoSexta As String
        Public Property HoraAlmocoTerca As String
        Public Property Id As String
        Public Property IdadeIrmao As String
        Public Property Intervalos As String
        Public Property LEI As String
        Public Property LEII As String
        Public Property LegendaFolhaSeparada As Boolean
        Public Property LinguaEstrangeira10Ano As String
        Public Property Livre As String
        Public Property MoradaEE As String
        Public Property MostraAnoTurma As Boolean
        Public Property MostraConsentimentos As Boolean
        Public Property MostraEnquadramento As Boolean
        Public Property NEE As Boolean
        Public Property NIF As String
        Public Property NISS As String
        Public Property NISSEE As String
        Public Property NRSigo As String
        Public Property NaoTemEduMoralERelegiosa As Boolean
        Public Property Naturalidade As String
        Public Property NifEE As String
        Public Property NomeAluno As String
        Public Property NomeEE As String
        Public Property NomeEscola1 As String
        Public Property NomeEscola2 As String
        Public Property NomeEscola3 As String
        Public Property NomeEscola4 As String
        Public Property NomeEscola5 As String
        Public Property NomeIrmao As String
        Public Property NomeMae As String
        Public Property NomeOutraConfissao As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumBIAct As String
        Public Property NumProcesso As String
        Public Property NumeroDocumentoIdentificacaoEE As String
        Public Property Observacoes As String
        Public Property ObservacoesDisSec As String
        Public Property OfertaEscola1 As String
        Public Property OutraConfissao As Boolean
        Public Property Parentesco As String
        Public Property ResidenciaAluno As String
        Public Property ResidenciaAlunoAct As String
        Public Property SNSEE As String
        Public Property TelefoneAluno As String
        Public Property TelefoneAtualizacaoDadosAluno As String
        Public Property TelefoneEE As String
        Public Property TelemovelAluno As String
        Public Property TelemovelAtualizacaoDadosAluno As String
        Public Property TemIrmaoNasEscolas As Boolean
        Public Property TextoRodape As String
        Public Property TipoDocumentoIdentificacaoEE As String
        Public Property TituloDT As String
        Public Property TituloExtra As String
        Public Property TituloObservacoes As String
        Public Property TituloTextoRodape As String
        Public Property TurmaAnterior As String
        Public Property UltimoTempo As String
        ''' <summary>
        ''' A subject of the student, filled from the subjects listing by column name.
        ''' </summary>
        Public Class Disciplina
            ''' <summary>
            ''' Every column is a string, so years, exam and final grades print exactly as the
            ''' listing gives them, with no numeric formatting here.
            ''' </summary>
            Public Property Disciplina As String
            Public Property Ano10 As String
            Public Property Ano11 As String
            Public Property Ano12 As String
            Public Property Exame As String
            Public Property Final As String
        End Class

        ''' <summary>
        ''' The parts of the form a questionnaire's sections are printed in.
        ''' </summary>
        Public Enum ReportEnum
            ''' <summary>
            ''' First member, value 0, so an unset ReportEnum is Nenhum; AddQuestionario accepts it
            ''' as a key like any other part.
            ''' </summary>
            Nenhum
            CadastroIdent
            Identificacao
            Beneficios
            Atualizacao
            DadosBasicos
            Matricula
            Frequencia
            Transferencia
            Saida
            SaidaEE
            Desenvolvimento_Curricular
            OutrosDados
            OutrosDocumentos
            Outros
        End Enum
    End Class

    ''' <summary>
    ''' The flag the callers pass with the data: each form's callers set it for one output format.
    ''' </summary>
    Public Property FormatoAlternativo As Boolean

    ''' <summary>
    ''' InitializeComponent builds the designed items, including the detail section whose text boxes
    ''' SetVisibilidade walks; nothing else can run before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Call this before SetVisibilidade: until the data source is a Formula, SetVisibilidade
    ''' returns without touching any item.
    ''' </summary>
    Public Sub SetFormula(formula As Formula, Optional formatoAlternativo As Boolean = False)
        ' Me. is needed because Visual Basic ignores case, so the parameter hides the property;
        ' without it the parameter would be assigned to itself.
        Me.FormatoAlternativo = formatoAlternativo
        DataSource = formula
    End Sub

    ''' <summary>
    ''' Shows only the fields the data fills: a text box bound to a field that is Nothing or blank is
    ''' hidden, the others shown.
    ''' </summary>
    Public Sub SetVisibilidade()
        ' TryCast gives Nothing for any other data source (none, a list, a table), and the method
        ' then changes nothing.
        Dim formula = TryCast(DataSource, Formula)
        If formula Is Nothing Then Return
        ' Only text boxes placed directly in detail.Items are checked; boxes inside panels, other
        ' sections or subreports keep their visibility.
        For Each item In detail.Items.OfType(Of Telerik.Reporting.TextBox)()
            ' The box's Value expression is evaluated against the formula; e.g. a box bound to NIF
            ' with NIF = "  " gives whitespace and is hidden, with NIF = "123" it is shown.
            Dim valor = Telerik.Reporting.ExpressionEvaluator.Evaluate(item.Value, formula)
            ' Visible is set both ways, so calling again after the data changes shows boxes that
            ' were hidden and have since been filled.
            item.Visible = valor IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(valor.ToString())
        Next
    End Sub
End Class
