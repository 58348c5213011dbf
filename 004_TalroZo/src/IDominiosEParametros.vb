' Declares loading and saving of evaluation domains and parameters. The load functions return
' lists of DTODominiosEParametros.Avaliacao, GuardaAvaliacoes takes such a list back with the
' user's IP, and the Get functions return each area's parameters in a dictionary keyed by area.
' Separate members serve the professional and secondary cases.
Imports TalroZo.DALDTOs

Public Interface IDominiosEParametros
    Function LoadParametrosEDominios(lIDOfertaTurno As List(Of Integer), periodo As Integer, anoLetivo As Integer, userIp As String, idAno As Integer) As List(Of DTODominiosEParametros.Avaliacao)
    Function LoadParametrosEDominiosProfissional(idTurma As Integer, idAno As Integer, numeroOfertaCurso As Integer, idDisciplina As Integer,
                                                    idMatrizCurricular As Integer, idsOfertaTurno As List(Of Integer), porAluno As Boolean, idAluno As Integer,
                                                    idMatricula As Integer, idLinhaMatricula As Integer, situacao As String, periodo As Integer,
                                                    anoLetivo As Integer) As List(Of DTODominiosEParametros.Avaliacao)
    ''' <summary>
    ''' The two overloads differ only by periodoClassico; callers without that period use this
    ''' shorter one.
    ''' </summary>
    Sub GuardaAvaliacoes(aval As List(Of DTODominiosEParametros.Avaliacao), userIp As String)
    Sub GuardaAvaliacoes(aval As List(Of DTODominiosEParametros.Avaliacao), userIp As String, periodoClassico As Integer)

    Function GetDominiosEParametrosDic(idMatriz As Integer, anoLetivo As Integer, idAno As Integer) As Dictionary(Of InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina))
    ''' <summary>
    ''' Keys this dictionary by DTOAreasParametrosCurriculos instead of the DAL area type that the
    ''' other two use.
    ''' </summary>
    Function GetDominiosEParametrosDicProfissional(idMatriz As Integer, anoLetivo As Integer, idAno As Integer, numeroOfertaCurso As Integer) As Dictionary(Of DTOAreasParametrosCurriculos, List(Of InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina))
    Function GetDominiosEParametrosDicSecundario(idMatriz As Integer, anoLetivo As Integer, idAno As Integer) As Dictionary(Of InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina, List(Of InovarDal.DALENSINOBASICO.ParametroSecundario))
End Interface
