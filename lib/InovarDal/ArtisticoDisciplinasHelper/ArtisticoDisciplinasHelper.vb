''' <summary>
''' The subjects of the specialised artistic courses (instruments, keyboard instruments and ensemble
''' classes) that the course plans and the MISI export name by field rather than by key.
''' </summary>
''' <remarks>
''' The instrument keys are the C_Disciplina keys that the older music plans write as literals (1020 to
''' 1046, in the same order); 971 is the key that the artistic subject list gives to "Classes de Conjunto".
''' No part names the keys of the single ensemble classes or of the keyboard instruments, nor the MISI
''' codes of any of these subjects: those keys are negative (no C_Disciplina row has them, so nothing is
''' matched by mistake) and the MISI codes 0, until the installation's values are known.
''' </remarks>
Public Class ArtisticoDisciplinasHelper

    ''' <summary>
    ''' One subject: its key in C_Disciplina and what the MISI export reports for it (a discipline code
    ''' and the parameter that tells subjects sharing that code apart).
    ''' </summary>
    Public Class Disciplina
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property IDMISI As Integer
        Public ReadOnly Property ParametroMISI As String

        Public Sub New(ByVal id As Integer, ByVal idMisi As Integer, ByVal parametroMisi As String)
            Me.ID = id
            Me.IDMISI = idMisi
            Me.ParametroMISI = parametroMisi
        End Sub
    End Class

    Public Shared ReadOnly Inst_Acordeao As New Disciplina(1020, 0, "Acordeão")
    Public Shared ReadOnly Inst_Alaude As New Disciplina(1021, 0, "Alaúde")
    Public Shared ReadOnly Inst_Bandolim As New Disciplina(1022, 0, "Bandolim")
    Public Shared ReadOnly Inst_Bateria As New Disciplina(1023, 0, "Bateria")
    Public Shared ReadOnly Inst_Clarinete As New Disciplina(1024, 0, "Clarinete")
    Public Shared ReadOnly Inst_Clavicordio As New Disciplina(1025, 0, "Clavicórdio")
    Public Shared ReadOnly Inst_Contrabaixo As New Disciplina(1026, 0, "Contrabaixo")
    Public Shared ReadOnly Inst_Cravo As New Disciplina(1027, 0, "Cravo")
    Public Shared ReadOnly Inst_Fagote As New Disciplina(1028, 0, "Fagote")
    Public Shared ReadOnly Inst_FlautaBisel As New Disciplina(1029, 0, "Flauta de Bisel")
    Public Shared ReadOnly Inst_Flauta As New Disciplina(1030, 0, "Flauta Transversal")
    Public Shared ReadOnly Inst_GuitarraClassica As New Disciplina(1031, 0, "Guitarra Clássica")
    Public Shared ReadOnly Inst_GuitarraPortuguesa As New Disciplina(1032, 0, "Guitarra Portuguesa")
    Public Shared ReadOnly Inst_Harpa As New Disciplina(1033, 0, "Harpa")
    Public Shared ReadOnly Inst_Oboe As New Disciplina(1034, 0, "Oboé")
    Public Shared ReadOnly Inst_Orgao As New Disciplina(1035, 0, "Órgão")
    Public Shared ReadOnly Inst_Percussao As New Disciplina(1036, 0, "Percussão")
    Public Shared ReadOnly Inst_Piano As New Disciplina(1037, 0, "Piano")
    Public Shared ReadOnly Inst_Saxofone As New Disciplina(1038, 0, "Saxofone")
    Public Shared ReadOnly Inst_Tuba As New Disciplina(1039, 0, "Tuba")
    Public Shared ReadOnly Inst_Trombone As New Disciplina(1040, 0, "Trombone")
    Public Shared ReadOnly Inst_Trompa As New Disciplina(1041, 0, "Trompa")
    Public Shared ReadOnly Inst_Trompete As New Disciplina(1042, 0, "Trompete")
    Public Shared ReadOnly Inst_ViolaDaGamba As New Disciplina(1043, 0, "Viola da Gamba")
    Public Shared ReadOnly Inst_Violeta As New Disciplina(1044, 0, "Violeta")
    Public Shared ReadOnly Inst_Violino As New Disciplina(1045, 0, "Violino")
    Public Shared ReadOnly Inst_Violoncelo As New Disciplina(1046, 0, "Violoncelo")

    Public Shared ReadOnly Inst_Tecla_Orgao As New Disciplina(-1, 0, "Órgão")
    Public Shared ReadOnly Inst_Tecla_Piano As New Disciplina(-2, 0, "Piano")
    Public Shared ReadOnly Inst_Tecla_Cravo As New Disciplina(-3, 0, "Cravo")

    Public Shared ReadOnly ClassesConjunto As New Disciplina(971, 0, "")
    Public Shared ReadOnly ClassesConjunto_Coro As New Disciplina(-4, 0, "Coro")
    Public Shared ReadOnly ClassesConjunto_CoroGregoriano As New Disciplina(-5, 0, "Coro Gregoriano")
    Public Shared ReadOnly ClassesConjunto_EstudioDeOpera As New Disciplina(-6, 0, "Estúdio de Ópera")
    Public Shared ReadOnly ClassesConjunto_MusicaCamara As New Disciplina(-7, 0, "Música de Câmara")
    Public Shared ReadOnly ClassesConjunto_Orquestra As New Disciplina(-8, 0, "Orquestra")

    ''' <summary>
    ''' The keys of every instrument subject (not the keyboard instruments of the science component),
    ''' in the order of the fields above. A new list on each call.
    ''' </summary>
    Public Shared Function IdsInstrumento() As List(Of Integer)
        Return New List(Of Integer) From {
            Inst_Acordeao.ID, Inst_Alaude.ID, Inst_Bandolim.ID, Inst_Bateria.ID, Inst_Clarinete.ID, Inst_Clavicordio.ID,
            Inst_Contrabaixo.ID, Inst_Cravo.ID, Inst_Fagote.ID, Inst_FlautaBisel.ID, Inst_Flauta.ID, Inst_GuitarraClassica.ID,
            Inst_GuitarraPortuguesa.ID, Inst_Harpa.ID, Inst_Oboe.ID, Inst_Orgao.ID, Inst_Percussao.ID, Inst_Piano.ID,
            Inst_Saxofone.ID, Inst_Tuba.ID, Inst_Trombone.ID, Inst_Trompa.ID, Inst_Trompete.ID, Inst_ViolaDaGamba.ID,
            Inst_Violeta.ID, Inst_Violino.ID, Inst_Violoncelo.ID}
    End Function

End Class
