Imports InovarDal

Namespace SASE
    ''' <summary>
    ''' The SASE tiers (DALSASE.Escalo) of a school and year, found by abbreviation and level, and the
    ''' POPH tier codes, which read POCH from 2018 on (as DiversosService.GetListaEscaloesParaMatricula lists them).
    ''' </summary>
    Partial Public Class EscaloesService

        ''' <summary>
        ''' "POPHA" gives "POCHA" from 2018 on; earlier years keep the POPH code.
        ''' </summary>
        Public Function GetConversionTipoEscalaoPOPH(ByVal AnoLectivo As Integer, ByVal Escalao As String) As String
            If Escalao Is Nothing OrElse AnoLectivo < 2018 Then Return Escalao
            Return Escalao.Replace("POPH", "POCH")
        End Function

        ''' <summary>
        ''' The tier of that school, year, abbreviation and level; a tier that the year lacks is created
        ''' first (so a year's tiers can be carried over to the next).
        ''' </summary>
        Public Function DaIdEscalaoPeloTipo_Nivel(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Abreviatura As String, ByVal IDNivelEnsino As Integer) As Integer
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.Escalo.Columns.Pk_Escalao).From(DALSASE.Escalo.Schema) _
                .Where(DALSASE.Escalo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(DALSASE.Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .And(DALSASE.Escalo.Columns.Abreviatura).IsEqualTo(Abreviatura) _
                .And(DALSASE.Escalo.Columns.Fk_NivelEnsino).IsEqualTo(IDNivelEnsino) _
                .ExecuteDataSet().Tables(0)
            If dt.Rows.Count > 0 Then Return CInt(dt.Rows(0)(0))

            Dim novo As New DALSASE.Escalo()
            novo.Fk_Escola = IDEscola
            novo.AnoLectivo = AnoLectivo
            novo.Abreviatura = Abreviatura
            novo.Fk_NivelEnsino = IDNivelEnsino
            novo.Disponivel = True
            novo.Save()
            Return novo.Pk_Escalao
        End Function

        ''' <summary>
        ''' The tier of that year, level and abbreviation (a tier for special needs first when NEE, else one
        ''' that is not); 0 when the year has none.
        ''' </summary>
        Public Function GetFKEscalao(ByVal AnoLectivo As Integer, ByVal IDNivelEnsino As Integer, ByVal Abreviatura As String, ByVal NEE As Boolean) As Integer
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.Escalo.Columns.Pk_Escalao, DALSASE.Escalo.Columns.EscalaoParaDeficientes).From(DALSASE.Escalo.Schema) _
                .Where(DALSASE.Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .And(DALSASE.Escalo.Columns.Fk_NivelEnsino).IsEqualTo(IDNivelEnsino) _
                .And(DALSASE.Escalo.Columns.Abreviatura).IsEqualTo(Abreviatura) _
                .ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return 0
            Dim paraNEE = Function(r As DataRow) Not IsDBNull(r(1)) AndAlso Trim(CStr(r(1))) <> "" AndAlso Trim(CStr(r(1))) <> "0" AndAlso Not String.Equals(Trim(CStr(r(1))), "False", StringComparison.OrdinalIgnoreCase)
            Dim escolhida As DataRow = dt.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) paraNEE(r) = NEE)
            Return CInt(If(escolhida, dt.Rows(0))(0))
        End Function

        ''' <summary>
        ''' Writes the SASE tier's text on a regular enrolment, dated today.
        ''' </summary>
        Public Sub GravaEscalaoMatriculaAluno(ByVal IDMatricula As Integer, ByVal Escalao As String, ByVal Utilizador As String, ByVal EnderecoIP As String)
            Dim mat As New DALENSINOBASICO.Matricula(IDMatricula)
            If mat.IsNew Then Exit Sub
            mat.EscalaoAse = Escalao
            mat.DataAlteracaoEscalao = Date.Now.Date
            mat.Save(Mid(Utilizador, 1, 50))
        End Sub

        ''' <summary>The tier's abbreviation (DALSASE.Escalo); "" for an unknown tier.</summary>
        Public Function DaAbreviaturaEscalao(ByVal IDEscalao As Integer) As String
            Dim escalao As New DALSASE.Escalo(IDEscalao)
            Return If(escalao.IsNew, "", escalao.Abreviatura)
        End Function

        ''' <summary>
        ''' The POPH tier codes that the school year offers (POPHC from 2017 on, as
        ''' DiversosService.GetListaEscaloesParaMatricula lists them), each with the code the year shows.
        ''' </summary>
        Public Function GetDicionarioEscaloesPOPH(ByVal AnoLectivo As Integer) As Dictionary(Of String, String)
            Dim codigos As New List(Of String) From {"POPH", "POPHA", "POPHB"}
            If AnoLectivo >= 2017 Then codigos.Add("POPHC")
            codigos.Add("POPHS")
            Return codigos.ToDictionary(Function(x) x, Function(x) GetConversionTipoEscalaoPOPH(AnoLectivo, x))
        End Function

    End Class
End Namespace
