Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The descriptive synthesis of the student's subject (option group) in the period: the
    ''' period's Sintese of the line's grade record (LinhaMatriculaNota), with that record's id;
    ''' (0, "") when there is none.
    ''' </summary>
    Public Function DaSinteseDescritivaAluno(pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, pkGrupoOpcaoDisciplinar As Integer) As Tuple(Of Integer, String)
        Return DaSinteseDescritivaAluno(pkMatricula, New MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar), periodo)
    End Function

    ''' <summary>The same for an enrolment line of the student.</summary>
    Public Function DaSinteseDescritivaAluno(pkMatricula As Integer, pkLinhaMatricula As Integer, periodo As Integer) As Tuple(Of Integer, String)
        If pkLinhaMatricula = 0 Then Return Tuple.Create(0, "")
        Dim nota As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, pkLinhaMatricula)
        If nota.IsNew Then Return Tuple.Create(0, "")
        Dim sintese = Choose(periodo, nota.Sintese1Periodo, nota.Sintese2Periodo, nota.Sintese3Periodo)
        Return Tuple.Create(nota.Pk_LinhaMatriculaNota, If(CStr(sintese), ""))
    End Function

    ''' <summary>The interim synthesis of the period (LinhaMatriculaNotasIntercalares), as above.</summary>
    Public Function DaSinteseDescritivaAlunoIntercalar(pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, pkGrupoOpcaoDisciplinar As Integer) As Tuple(Of Integer, String)
        Dim pkLinha = New MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar)
        If pkLinha = 0 Then Return Tuple.Create(0, "")
        Dim nota As New LinhaMatriculaNotasIntercalare(LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula, pkLinha)
        If nota.IsNew Then Return Tuple.Create(0, "")
        Dim sintese = Choose(periodo, nota.Sintese1Periodo, nota.Sintese2Periodo, nota.Sintese3Periodo)
        Return Tuple.Create(nota.Pk_LinhaMatriculaNotasIntercalares, If(CStr(sintese), ""))
    End Function

    ''' <summary>
    ''' Stores the student's synthesis of the subject in the period on the line's grade record
    ''' (created when the line has none). A student without a line of that subject changes nothing.
    ''' </summary>
    Public Sub GravaSinteseAluno(sintese As String, pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, user As String, pkGrupoOpcaoDisciplinar As Integer, ip As String)
        Dim pkLinha = New MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar)
        If pkLinha = 0 OrElse periodo < 1 OrElse periodo > 3 Then Return
        Dim nota As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, pkLinha)
        nota.Fk_LinhaMatricula = pkLinha
        Select Case periodo
            Case 1 : nota.Sintese1Periodo = sintese
            Case 2 : nota.Sintese2Periodo = sintese
            Case 3 : nota.Sintese3Periodo = sintese
        End Select
        nota.Save(BriteRix.DAL.UtilService.BuildBy(user, ip, 50))
    End Sub

    ''' <summary>The same on the line's interim grade record.</summary>
    Public Sub GravaSinteseAlunoIntercalar(sintese As String, pkMatricula As Integer, pkDisciplina As Integer, periodo As Integer, user As String, pkGrupoOpcaoDisciplinar As Integer)
        Dim pkLinha = New MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar)
        If pkLinha = 0 OrElse periodo < 1 OrElse periodo > 3 Then Return
        Dim nota As New LinhaMatriculaNotasIntercalare(LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula, pkLinha)
        nota.Fk_LinhaMatricula = pkLinha
        Select Case periodo
            Case 1 : nota.Sintese1Periodo = sintese
            Case 2 : nota.Sintese2Periodo = sintese
            Case 3 : nota.Sintese3Periodo = sintese
        End Select
        nota.Save(user)
    End Sub

End Class

End Namespace
