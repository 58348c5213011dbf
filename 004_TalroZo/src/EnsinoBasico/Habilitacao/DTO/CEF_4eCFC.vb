Namespace EnsinoBasico.HabilitacaoAluno.DTO
    ''' <summary>
    ''' A student's CEF type 4 / CFC qualification (HabilitacoesCEFTipo4eCFC) with its subjects; the
    ''' dates travel as dd/mm/yyyy text.
    ''' </summary>
    Public Class CEF_4eCFC
        ''' <summary>
        ''' The three averages are text like the dates, so whoever fills them sets their number
        ''' format and readers must parse them.
        ''' </summary>
        Public Property PK_Habilitacao As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Curso As Integer
        Public Property FK_NivelEnsino As Integer
        Public Property Curso As String
        Public Property DataConclusao As String
        Public Property DataDiploma As String
        Public Property ECT As String
        Public Property PAF As String
        Public Property MediaCientifica As String
        Public Property MediaSociocultural As String
        Public Property MediaTecnologica As String
        Public Property RegistoManual As Boolean
        Public Property Livro As String
        Public Property Folha As String
        ''' <summary>
        ''' The document numbers are integers while the codes beside them are text, and an unset
        ''' number reads 0, the Integer default.
        ''' </summary>
        Public Property NumeroDocumentoDiploma As Integer
        Public Property CodigoDocumentoDiploma As String
        Public Property PasseJovemDiploma As String
        Public Property NumeroDocumentoCertificado As Integer
        Public Property CodigoDocumentoCertificado As String
        Public Property PasseJovemCertificado As String
        Public Property AreasExperienciasDesenvolvidasPIT As String
        Public Property LinkDiploma As String
        Public Property LinkCertificado As String
        Public Property CertificadoDiplomaDL54 As String
        ''' <summary>
        ''' Not initialised here, so a new instance holds Nothing until a list is assigned, and
        ''' adding to it first throws a NullReferenceException.
        ''' </summary>
        Public Property Disciplinas As List(Of CEF_4eCFCNota)
    End Class

    ''' <summary>
    ''' One subject of a CEF type 4 / CFC qualification: its marks, its curriculum category and, when
    ''' asked for, its teaching hours.
    ''' </summary>
    Public Class CEF_4eCFCNota
        Public Property PK_HabilitacaoNota As Integer
        Public Property FK_Habilitacao As Integer
        Public Property FK_Disciplina As Integer
        Public Property Disciplina As String
        ''' <summary>
        ''' The subject mark is a Double while the exam mark is text, so the exam mark can be left
        ''' empty instead of holding a number.
        ''' </summary>
        Public Property Nota As Double
        Public Property NotaExame As String
        Public Property Categoria As String
        Public Property Ordem As Integer
        Public Property RegistoManual As Boolean
        ''' <summary>
        ''' Stays 0, the Double default, when the hours were not asked for.
        ''' </summary>
        Public Property CargaHoraria As Double
    End Class
End Namespace
