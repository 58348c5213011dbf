' Routes enrolment queries and updates to the data layer or service of the teaching subsystem that
' matches the given application type. Professional enrolments are mostly read straight from the
' BriteRix data layer. Basic, secondary and recurrent enrolments are handed to their own services
' or data layers. Type or subsystem combinations that are not handled get an empty result rather
' than an error.
Imports TalroZo.DALDTOs
Imports DAL = BriteRix.DAL
Imports DALRec = InovarRecorrenteDAL.DAL
Imports DALMISI = InovarDal.DALMISI

Namespace GLOBAL_
Public Class MatriculaService

    ''' <summary>
    ''' The professional branch reads the stored class order number by enrolment key only, so
    ''' idTurma matters only when the call is handed to the secondary-education service.
    ''' </summary>
    Public Shared Function GetNumeroOrdem(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idMatricula As Integer, idTurma As Integer) As Integer 'Case: [TALROZO-119]
        If app = TIPOS_APLICACAO.PROFISSIONAL Then
            Dim result As Integer = DAL.DB.Select(DAL.Matricula.Columns.NumeroOrdemTurma). _
           From(DAL.Matricula.Schema). _
           Where(DAL.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula). _
           ExecuteScalar(Of Integer)()
            Return result
        Else
            Dim ms As New EnsinoSecundario.MatriculasService
            Return ms.GetNumeroOrdemTurma(idMatricula, idTurma)
        End If
    End Function

    ''' <summary>
    ''' Returns a new, empty DTO when the application type is neither basic nor professional.
    ''' </summary>
    Public Function DaDadosEncarregadoEducacaoPelaMatricula(ByVal pkMatricula As Integer, ByVal app As MilaLia.Core.Shared.AppItem) As DTOEncEducacao
        Dim dadosEnc As New DTOEncEducacao
        Select Case app
            Case TIPOS_APLICACAO.EBASICO
                Dim sv As New EnsinoBasico.MatriculaService
                dadosEnc = sv.DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula)
            Case TIPOS_APLICACAO.PROFISSIONAL
                ' Exit Select keeps the empty DTO created above, so callers get an empty result
                ' instead of a failure when the professional subsystem is absent.
                If Not SubSistema.TemProfissional(False) Then Exit Select
                Dim sv As New Profissional.ProfissionalMatriculaService
                dadosEnc = sv.DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula)
        End Select
        Return dadosEnc
    End Function

    ''' <summary>
    ''' Both subsystems can be active, so both writes may run for the same pupil and year. The
    ''' regular write runs first. If neither subsystem is active, nothing is written.
    ''' </summary>
    Public Sub GravarDadosDaFiliacaoOuProprioParaEncEdc(ByVal pkAluno As Integer, ByVal anoLectivo As Integer, user As String, ip As String)
        If SubSistema.TemRegular Then
            Dim sv As New EnsinoBasico.MatriculaService
            sv.GravarDadosDaFiliacaoOuProprioParaEncEdc(pkAluno, anoLectivo, user, ip)
        End If
        If SubSistema.TemProfissional(False) Then
            Dim sv As New Profissional.ProfissionalMatriculaService
            sv.GravarDadosDaFiliacaoOuProprioParaEncEdc(pkAluno, anoLectivo, user, ip)
        End If
    End Sub

    Public Shared Function DaDadosSituacaoMatricula(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idsSituacoes As List(Of Integer)) As List(Of DTOSituacaoMatricula)
        ' Returns before any query is built, so no query runs for an empty id list.
        If app = TIPOS_APLICACAO.NENHUM OrElse Not idsSituacoes.Any Then Return New List(Of DTOSituacaoMatricula)
        ' Each branch selects the same three columns, so each one maps onto DTOSituacaoMatricula
        ' in the same way. Only the data layer queried changes.
        Select Case app
            Case TIPOS_APLICACAO.EBASICO
                Return DALMISI.DB.Select(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula, DALMISI.SituacaoMatricula.Columns.Abreviatura, DALMISI.SituacaoMatricula.Columns.Descricao) _
                                 .From(DALMISI.SituacaoMatricula.Schema) _
                                 .Where(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula).In(idsSituacoes) _
                                 .ExecuteTypedList(Of DTOSituacaoMatricula)()
            Case TIPOS_APLICACAO.PROFISSIONAL
                Return DAL.DB.Select(DAL.SituacaoMatricula.Columns.Pk_SituacaoMatricula, DAL.SituacaoMatricula.Columns.Abreviatura, DAL.SituacaoMatricula.Columns.Descricao) _
                                 .From(DAL.SituacaoMatricula.Schema) _
                                 .Where(DAL.SituacaoMatricula.Columns.Pk_SituacaoMatricula).In(idsSituacoes) _
                                 .ExecuteTypedList(Of DTOSituacaoMatricula)()
            Case TIPOS_APLICACAO.RECORRENTE
                Return DALRec.DB.Select(DALRec.SituacaoMatricula.Columns.Pk_SituacaoMatricula, DALRec.SituacaoMatricula.Columns.Abreviatura, DALRec.SituacaoMatricula.Columns.Descricao) _
                                          .From(DALRec.SituacaoMatricula.Schema) _
                                          .Where(DALRec.SituacaoMatricula.Columns.Pk_SituacaoMatricula).In(idsSituacoes) _
                                          .ExecuteTypedList(Of DTOSituacaoMatricula)()
            ' Any other application type gets an empty list.
            Case Else
                Return New List(Of DTOSituacaoMatricula)
        End Select
    End Function

End Class
End Namespace
