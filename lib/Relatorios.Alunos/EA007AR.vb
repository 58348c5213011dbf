''' <summary>
''' The enrolment form of a student of the artistic courses with a regular school: as AE007, with the regular school, class and year.
''' </summary>
Partial Public Class EA007AR
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' The student's data the form shows.
    ''' </summary>
    Public Class Formula
        Public Property AlunoNEE As Boolean
        Public Property AnoAnterior As String
        Public Property AnoLectivoCorrente As String
        Public Property AnoLectivoSeguinte As String
        Public Property AnoRegular As String
        Public Property ApenasDadosAlunoEE As Boolean
        Public Property BoletimNoTitulo As Boolean
        Public Property Comentario As String
        Public Property ConcelhoNaturalidade As String
        Public Property Disciplinas As List(Of Formula.Disciplina)
        Public Property DistritoNaturalidade As String
        Public Property EmailAluno As String
        Public Property EmailEE As String
        Public Property Foto As Byte()
        Public Property FreguesiaNaturalidade As String
        Public Property Id As String
        Public Property LocalidadeAluno As String
        Public Property LocalidadeEE As String
        Public Property NIFEE As String
        Public Property NomeAluno As String
        Public Property NomeEE As String
        Public Property NumProcesso As String
        Public Property ResidenciaAluno As String
        Public Property ResidenciaEE As String
        Public Property TelefoneAluno As String
        Public Property TelefoneEE As String
        Public Property TelemovelAluno As String
        Public Property TelemovelEE As String
        Public Property TextoRodape As String
        Public Property TituloObservacoes As String
        Public Property TurmaAnterior As String
        Public Property TurmaRegular As String
        Public Property escolaRegular As String
        Public Property instrumento As String
        ''' <summary>
        ''' A subject of the student, filled from the subjects listing by column name.
        ''' </summary>
        Public Class Disciplina
            Public Property Disciplina As String
            Public Property Pk_Disciplina As Integer
            Public Property Grau As String
        End Class
    End Class

    ''' <summary>
    ''' The flag the callers pass with the data: each form's callers set it for one output format.
    ''' </summary>
    Public Property FormatoAlternativo As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetFormula(formula As Formula, Optional formatoAlternativo As Boolean = False)
        Me.FormatoAlternativo = formatoAlternativo
        DataSource = formula
    End Sub
End Class
