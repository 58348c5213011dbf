' Holds one student's vocational discipline record as plain data, with its keys, full name,
' average mark and module list all set in one constructor call.
Namespace EnsinoBasico.Vocacional
    Public Class DTODisciplinaAlunoVocacional
        Public Property Pk_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Pk_OfertaTurno As Integer
        Public Property Pk_LinhaMatricula As Integer
        Public Property Media As Double
        Public Property Modulos As List(Of DTO.ModuloAlunoDisciplina)

        ''' <summary>
        ''' Each argument goes straight into its property with no checks, so a Nothing name or
        ''' module list is stored as given.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer, ByVal nomeExtenso As String, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal pkOfertaTurno As Integer, ByVal pkLinhaMatricula As Integer, ByVal media As Double, ByVal lmodulos As List(Of DTO.ModuloAlunoDisciplina))
            Me.Pk_Disciplina = pkDisciplina
            Me.NomeExtenso = nomeExtenso
            Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.Pk_OfertaTurno = pkOfertaTurno
            Me.Pk_LinhaMatricula = pkLinhaMatricula
            Me.Media = media
            ' The caller's list object is stored rather than copied, so later changes to it show
            ' up in Modulos.
            Me.Modulos = lmodulos
        End Sub
    End Class
End Namespace
