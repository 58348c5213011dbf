Namespace Consulta

    ''' <summary>
    ''' One assessment instrument (test, work, ...) of a student as the consultation shows it: its date,
    ''' subject, module, grade (the mention when there is one, else the value) and kind of grade.
    ''' </summary>
    Public Class InstrumentoDeAvaliacao

        Public Property ID As Integer
        Public Property Data As Date
        Public Property Nota As String
        Public Property TipoAvaliacao As String
        Public Property NomeDisciplina As String
        Public Property IDTipoAvaliacao As Integer
        Public Property Descricao As String
        Public Property SiglaDisciplina As String
        Public Property NotasZeroVinte As Boolean
        Public Property NotaValor As String
        Public Property Positiva As Boolean
        Public Property NotaDescritiva As String
        Public Property Dominio As String
        Public Property Modulo As String = ""
        Public Property Observacao As String = ""

        Public Sub New(ID As Integer, Data As Date, Nota As String, TipoAvaliacao As String, NomeDisciplina As String, IDTipoAvaliacao As Integer,
                       Descricao As String, SiglaDisciplina As String, NotasZeroVinte As Boolean, NotaValor As String, Positiva As Boolean,
                       NotaDescritiva As String, Dominio As String)
            Me.ID = ID
            Me.Data = Data
            Me.Nota = Nota
            Me.TipoAvaliacao = TipoAvaliacao
            Me.NomeDisciplina = NomeDisciplina
            Me.IDTipoAvaliacao = IDTipoAvaliacao
            Me.Descricao = Descricao
            Me.SiglaDisciplina = SiglaDisciplina
            Me.NotasZeroVinte = NotasZeroVinte
            Me.NotaValor = NotaValor
            Me.Positiva = Positiva
            Me.NotaDescritiva = NotaDescritiva
            Me.Dominio = Dominio
        End Sub

    End Class

    ''' <summary>
    ''' An instrument of the assessment objectives (Sybenia): the objective assessed, its domain, the
    ''' student's final grade of the module and the share of graded students.
    ''' </summary>
    Public Class InstrumentoDeAvaliacaoSybenia
        Inherits InstrumentoDeAvaliacao

        Public Property Objetivo As String = ""
        Public Property IdDominio As Integer
        Public Property NotaFinal As Double
        Public Property Percentagem As Double

        Public Sub New(ID As Integer, Data As Date, Nota As String, TipoAvaliacao As String, NomeDisciplina As String, IDTipoAvaliacao As Integer,
                       Descricao As String, SiglaDisciplina As String, NotasZeroVinte As Boolean, NotaValor As String, Positiva As Boolean)
            MyBase.New(ID, Data, Nota, TipoAvaliacao, NomeDisciplina, IDTipoAvaliacao, Descricao, SiglaDisciplina, NotasZeroVinte, NotaValor, Positiva, "", "")
        End Sub

    End Class

End Namespace
