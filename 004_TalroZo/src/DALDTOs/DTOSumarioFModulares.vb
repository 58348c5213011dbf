Namespace DALDTOs
    ''' <summary>
    ''' A summary of a modular training (F_Sumario) as its list shows it, numbered from the oldest.
    ''' </summary>
    Public Class DTOSumarioFModulares
        Public Property Pk_Sumario As Integer
        Public Property Data As Date
        Public Property DataEscritaSumario As Date
        Public Property HoraInicio As String
        Public Property HoraFim As String
        Public Property Sumario As String
        Public Property NumeroSumario As Integer

        Public Sub New()
        End Sub

        Public Sub New(Pk_Sumario As Integer, Data As Date, DataEscritaSumario As Date, HoraInicio As String, HoraFim As String, Sumario As String, NumeroSumario As Integer)
            Me.Pk_Sumario = Pk_Sumario
            Me.Data = Data
            Me.DataEscritaSumario = DataEscritaSumario
            Me.HoraInicio = HoraInicio
            Me.HoraFim = HoraFim
            Me.Sumario = Sumario
            Me.NumeroSumario = NumeroSumario
        End Sub
    End Class

    ''' <summary>
    ''' The heading of a modular training's pages: its UFCD (code and name), hours, class, dates,
    ''' trainer, whether it is closed, and the name of that trainer.
    ''' </summary>
    Public Class DTOFormacoesModularesAlunos
        Public Property Codigo As String
        Public Property UFCD As String
        Public Property Horas As String
        Public Property Turma As String
        Public Property Inicio As Date
        Public Property Fim As Date
        Public Property FK_Professor As Integer
        Public Property Termo As Boolean
        Public Property Pk_FModulares As Integer
        Public Property NomeDocente As String

        Public Sub New(Codigo As String, UFCD As String, Horas As String, Turma As String, Inicio As Date, Fim As Date,
                       FK_Professor As Integer, Termo As Boolean, Pk_FModulares As Integer, NomeDocente As String)
            Me.Codigo = Codigo
            Me.UFCD = UFCD
            Me.Horas = Horas
            Me.Turma = Turma
            Me.Inicio = Inicio
            Me.Fim = Fim
            Me.FK_Professor = FK_Professor
            Me.Termo = Termo
            Me.Pk_FModulares = Pk_FModulares
            Me.NomeDocente = NomeDocente
        End Sub
    End Class
End Namespace
