Namespace DALDTOs

    ''' <summary>
    ''' A timetable block on one date with its detail rows.
    ''' </summary>
    Public Class DTOBlocoHorario

        Public Property Data As DateTime
        Public Property HoraInicio As String
        Public Property HoraTermo As String


        Public Property Detalhes As List(Of DTOBlocoHorarioDetalhe)

        Public Sub New(data As DateTime, inicio As String, termo As String, detalhes As List(Of DTOBlocoHorarioDetalhe))
            Me.Data = data
            Me.HoraInicio = inicio
            Me.HoraTermo = termo
            ' The list is stored by reference, so ChangeTermo edits the caller's detail objects. A
            ' Nothing list makes the ForEach below throw.
            Me.Detalhes = detalhes
            'Sempre que a detail.HoraTermoEstipulada == "", modificar para HoraTermo
            Me.Detalhes.ForEach(AddressOf ChangeTermo)

        End Sub

        ''' <summary>
        ''' Visual Basic string equality treats Nothing as "", so a detail whose HoraTermoEstipulada
        ''' was never set also takes the block's HoraTermo. This runs only at construction, so later
        ''' changes to HoraTermo are not copied.
        ''' </summary>
        Private Sub ChangeTermo(detail As DTOBlocoHorarioDetalhe)
            If detail.HoraTermoEstipulada = "" Then
                detail.HoraTermoEstipulada = Me.HoraTermo
            End If
        End Sub

    End Class

    Public Class DTOBlocoHorarioDetalhe

        Public Property PK_Turma As Integer
        Public Property PK_OfertaTurno As Integer
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        ''' <summary>
        ''' TiposPontualidadeSumario possíveis: 1 -> Atrasado, 2 -> Adiantado, 3-> Presente
        ''' </summary>
        Public Property FK_TipoPontualidadeSumario As Integer = 3

        ''' <summary>
        ''' HoraTermoEstipulada => Quando existe um bloco em que a disciplina nao se mantem, não existe hora de termo do bloco, para poder ser preenchido
        ''' </summary>
        Public Property HoraTermoEstipulada As String

        Public Sub New(pkturma As Integer, pkofertaturno As Integer, pkdisciplina As Integer, disciplina As String)

            Me.PK_Turma = pkturma
            Me.PK_OfertaTurno = pkofertaturno
            Me.PK_Disciplina = pkdisciplina
            Me.Disciplina = disciplina

        End Sub

    End Class


End Namespace
