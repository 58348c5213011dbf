' Carries one configuration record: school year and active year; switches for summaries, the
' student programme, two resource-management flags, class ordering, alphabetical ordering and
' summaries per subject; a timetable grid with its use flag and minute count; and SMTP server,
' login, password, SSL and port. One constructor supplies every value, and each remains writable
' through auto-properties.
Namespace DALDTOs
    Public Class DTOConfiguracoes


        Public Property OrdenarAlfabeticamente As Boolean

        Public Property SumariosPorDisciplinas As Boolean


        Public Property OrdemTurma As Boolean

        Public Property Pk_Configuracao As Integer

        Public Property AnoLectivo As Integer

        Public Property AnoLectivoActivo As Integer

        Public Property Sumarios As Boolean

        Public Property ProgramaAlunos As Boolean

        Public Property GestRec As Boolean

        Public Property GestRecP As Boolean

        Public Property ServidorSMTP As String

        Public Property LoginSMTP As String

        Public Property PasswordSMTP As String

        Public Property Grelha As EducacaoFormacaoAdultos.ConfigTurmaGrelhaHoraria
        Public Property UsaGrelha As Boolean
        Public Property NumMinutos As Integer
        Public Property SSL As Boolean
        ''' <summary>
        ''' The port is held as text, not as a number.
        ''' </summary>
        Public Property Porta As String

        ''' <summary>
        ''' Several arguments change name on the way in: UsaGestReq and UsaGestReqP fill GestRec and
        ''' GestRecP, Pk_Config fills Pk_Configuracao, Ordem fills OrdemTurma, sumariosDisc fills
        ''' SumariosPorDisciplinas and ordAlf fills OrdenarAlfabeticamente.
        ''' </summary>
        Public Sub New(ByVal AnoLectivo As Integer, AnoLectivoActivo As Integer, ByVal Sumarios As Boolean, ByVal ProgramaAlunos As Boolean,
                       ByVal UsaGestReq As Boolean, UsaGestReqP As Boolean, ByVal ServidorSMTP As String, ByVal LoginSMTP As String, ByVal PasswordSMTP As String,
                       ByVal Pk_Config As Integer, ByVal Ordem As Boolean, sumariosDisc As Boolean, ByVal ordAlf As Boolean, Grelha As EducacaoFormacaoAdultos.ConfigTurmaGrelhaHoraria,
                       UsaGrelha As Boolean, NumMinutos As Integer, ssl As Boolean, porta As String)
            Me.SSL = ssl
            Me.Porta = porta
            Me.OrdenarAlfabeticamente = ordAlf
            Me.OrdemTurma = Ordem
            Me.AnoLectivo = AnoLectivo
            Me.AnoLectivoActivo = AnoLectivoActivo
            Me.Sumarios = Sumarios
            Me.ProgramaAlunos = ProgramaAlunos
            Me.GestRec = UsaGestReq
            Me.GestRecP = UsaGestReqP
            Me.ServidorSMTP = ServidorSMTP
            Me.LoginSMTP = LoginSMTP
            Me.PasswordSMTP = PasswordSMTP
            Me.Pk_Configuracao = Pk_Config
            Me.SumariosPorDisciplinas = sumariosDisc
            Me.Grelha = Grelha
            Me.UsaGrelha = UsaGrelha
            Me.NumMinutos = NumMinutos
        End Sub
    End Class
End Namespace
