Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Shared

''' <summary>
''' The interim-assessment counterpart of DominiosEParametros: the domain grades stored per interim
''' grade line (ProfessorSintesesDominiosAvaliacaoIntercalar) and the student's domains built from them.
''' The parameter grades are read by DominiosEParametros.GetParametrosMatriculaIntercalar.
''' </summary>
Public Class DominiosEParametrosIntercalares

    ''' <summary>
    ''' The domain grades of the given interim grade lines in one period (or moment), saved under app.
    ''' </summary>
    Public Shared Function GetDominiosMatricula(lIDLMNI As List(Of Int32), periodo As Int32, app As AppItem) As List(Of ProfessorSintesesDominiosAvaliacaoIntercalar)
        Return DB.Select.From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(lIDLMNI).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(app).ExecuteAsCollection(Of ProfessorSintesesDominiosAvaliacaoIntercalarCollection).GetList
    End Function

    ''' <summary>
    ''' As DominiosEParametros.BuildDominiosAluno, on the interim grades: the matrix's domains in
    ''' OrdemArea order, each with its parameters, and the parameters without a domain as one
    ''' "Sem domínio" group, first or last. Missing grades give ID 0 and empty values.
    ''' </summary>
    Public Shared Function BuildDominiosAluno(idLMNI As Integer, parametros As List(Of ProfessorSintesesAvaliacaoIntercalar), dominios As List(Of ProfessorSintesesDominiosAvaliacaoIntercalar), dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz, mostraSemDominiosNoInicio As Boolean) As List(Of DTODominiosEParametros.Dominio)
        Dim comDominio As New List(Of DTODominiosEParametros.Dominio)
        For Each dp As DTOAreasParametrosCurriculos In dominiosParametrosOriginais.D.OrderBy(Function(x) x.OrdemArea)
            comDominio.Add(NovoDominio(idLMNI, dp.Pk_AreaParametroCurriculoDisciplina, dp.Codigo, parametros, dominios, dominiosParametrosOriginais))
        Next

        Dim semDominio As New List(Of DTODominiosEParametros.Dominio)
        Dim dominioVazio = NovoDominio(idLMNI, 0, "Sem domínio", parametros, dominios, dominiosParametrosOriginais)
        If dominioVazio.Parametros.Count > 0 Then semDominio.Add(dominioVazio)

        If mostraSemDominiosNoInicio Then
            semDominio.AddRange(comDominio)
            Return semDominio
        End If
        comDominio.AddRange(semDominio)
        Return comDominio
    End Function

    Private Shared Function NovoDominio(idLMNI As Integer, idArea As Integer, nome As String, parametros As List(Of ProfessorSintesesAvaliacaoIntercalar), dominios As List(Of ProfessorSintesesDominiosAvaliacaoIntercalar), dominiosParametrosOriginais As DTODominiosEParametros.ParametrosDominiosMatriz) As DTODominiosEParametros.Dominio
        Dim listParams As New List(Of DTODominiosEParametros.Parametro)
        For Each p As ParametroCurriculoDisciplina In dominiosParametrosOriginais.P.FindAll(Function(x) x.Fk_AreaParametroCurriculoDisciplina = idArea)
            Dim par = parametros.Find(Function(x) x.Fk_LinhaMatriculaNotasIntercalares = idLMNI And x.Fk_ParametroCurriculoDisciplina = p.Pk_ParametroCurriculoDisciplina)
            If par Is Nothing Then
                listParams.Add(New DTODominiosEParametros.Parametro(0, p.Pk_ParametroCurriculoDisciplina, "", "", False, p.Parametro))
            Else
                listParams.Add(New DTODominiosEParametros.Parametro(par.Pk_ProfessorSinteseAvaliacaoIntercalar, par.Fk_ParametroCurriculoDisciplina, par.Nota, par.NotaDescricao, par.NotaPositiva, p.Parametro))
            End If
        Next

        Dim dom = dominios.Find(Function(x) x.Fk_LinhaMatriculaNotasIntercalares = idLMNI And x.Fk_AreaParametroCurriculoDisciplina = idArea)
        If dom Is Nothing Then Return New DTODominiosEParametros.Dominio(0, idArea, "", "", False, listParams, nome)
        Return New DTODominiosEParametros.Dominio(dom.Pk_ProfessorSinteseDominioAvaliacaoIntercalar, dom.Fk_AreaParametroCurriculoDisciplina, dom.Nota, dom.NotaDescricao, dom.NotaPositiva, listParams, nome)
    End Function

End Class
