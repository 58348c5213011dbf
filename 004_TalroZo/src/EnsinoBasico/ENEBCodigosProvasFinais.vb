Imports InovarDal

Namespace EnsinoBasico

    ''' <summary>
    ''' One final exam of basic education: its official code, the subject it examines (by the
    ''' subject's name in C_Disciplina) and whether it is a PLNM level (the rows after IndexToSplitRows).
    ''' </summary>
    Friend Class ProvaFinalEnsinoBasico
        Public Property Codigo As String
        Public Property NomeDisciplina As String
        Public Property PLNM As Boolean

        Public Sub New(codigo As String, nomeDisciplina As String, Optional plnm As Boolean = False)
            Me.Codigo = codigo
            Me.NomeDisciplina = nomeDisciplina
            Me.PLNM = plnm
        End Sub

        Friend Const Portugues As String = "Português"
        Friend Const LinguaPortuguesa As String = "Língua Portuguesa"
        Friend Const Matematica As String = "Matemática"
        Friend Const PortuguesLinguaNaoMaterna As String = "Português Língua Não Materna"

        ''' <summary>
        ''' The subject-code table of the exams (ENEBCodigosDisciplinas' layout): a row per exam and
        ''' subject found under its name, the PLNM rows last; IndexToSplitRows is the first PLNM row.
        ''' The subjects sit in no option group (0).
        ''' </summary>
        Friend Shared Function Tabela(codigos As ENEBCodigosDisciplinas, provas As IEnumerable(Of ProvaFinalEnsinoBasico), comNomeOferta As Boolean) As DataTable
            Dim dt = codigos.GetStructure()
            Dim ordenadas = provas.Where(Function(p) Not p.PLNM).Concat(provas.Where(Function(p) p.PLNM)).ToList()
            Dim ids = DaIdsDisciplinas(ordenadas.Select(Function(p) p.NomeDisciplina).Distinct())
            codigos._IndexToSplitRows = 0
            For Each p In ordenadas
                If Not ids.ContainsKey(p.NomeDisciplina) Then Continue For
                For Each idDisciplina In ids(p.NomeDisciplina)
                    dt.Rows.Add(dt.Rows.Count + 1, p.Codigo, idDisciplina, 0, dt.Rows.Count + 1, If(comNomeOferta, p.NomeDisciplina, ""))
                Next
                If Not p.PLNM Then codigos._IndexToSplitRows = dt.Rows.Count
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>Exam code to subject key; a code found under several subjects keeps the first.</summary>
        Friend Shared Function Codigos(tabela As DataTable) As Dictionary(Of String, Integer)
            Dim d As New Dictionary(Of String, Integer)
            For Each r As DataRow In tabela.Rows
                Dim codigo = CStr(r(ENEBCodigosDisciplinas.Columns.Codigo))
                If Not d.ContainsKey(codigo) Then d.Add(codigo, CInt(r(ENEBCodigosDisciplinas.Columns.FK_Disciplina)))
            Next
            Return d
        End Function

        ' The subjects are read from C_Disciplina by their extended name, official ones first.
        Private Shared Function DaIdsDisciplinas(nomes As IEnumerable(Of String)) As Dictionary(Of String, List(Of Integer))
            Dim d As New Dictionary(Of String, List(Of Integer))(StringComparer.OrdinalIgnoreCase)
            Dim lista = nomes.ToList()
            If lista.Count = 0 Then Return d
            Dim disciplinas = New DALENSINOBASICO.DisciplinaCollection() _
                .Where(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, SubSonic.Comparison.In, lista).Load() _
                .OrderByDescending(Function(x) x.Oficial).ThenBy(Function(x) x.Pk_Disciplina)
            For Each disc In disciplinas
                Dim nome = If(disc.NomeExtenso, "").Trim()
                If Not d.ContainsKey(nome) Then d(nome) = New List(Of Integer)
                d(nome).Add(disc.Pk_Disciplina)
            Next
            Return d
        End Function
    End Class

    ''' <summary>
    ''' The 1st cycle's final exams (provas finais do 4.º ano) of the school year: Português (41) and
    ''' Matemática (42).
    ''' </summary>
    ''' <remarks>Official codes of the 4th-year provas finais, sat from 2013 to 2015 (school years 2012 to 2014); an Azores school keeps them after that.</remarks>
    Public Class PFEBCodigosPriCiclo
        Inherits ENEBCodigosDisciplinas

        Public Sub New(schoolYear As Integer, schoolAcores As Boolean)
            MyBase.New(schoolYear, schoolAcores)
        End Sub

        Private Function Provas() As List(Of ProvaFinalEnsinoBasico)
            Dim l As New List(Of ProvaFinalEnsinoBasico)
            If _SchoolYear < 2012 OrElse (_SchoolYear > 2014 AndAlso Not _SchoolAcores) Then Return l
            l.Add(New ProvaFinalEnsinoBasico("41", ProvaFinalEnsinoBasico.Portugues))
            l.Add(New ProvaFinalEnsinoBasico("42", ProvaFinalEnsinoBasico.Matematica))
            Return l
        End Function

        Public Function GetDisciplineCode() As DataTable
            Return ProvaFinalEnsinoBasico.Tabela(Me, Provas(), False)
        End Function

        Public Function GetProveCode() As Dictionary(Of String, Integer)
            Return ProvaFinalEnsinoBasico.Codigos(GetDisciplineCode())
        End Function
    End Class

    ''' <summary>
    ''' The 2nd cycle's final exams (provas finais do 6.º ano) of the school year: Português (61),
    ''' Matemática (62) and PLNM (63, level A2; 64, level B1).
    ''' </summary>
    ''' <remarks>Official codes of the 6th-year provas finais, sat from 2012 to 2015 (school years 2011 to 2014); an Azores school keeps them after that.</remarks>
    Public Class ENEBCodigosSegCiclo
        Inherits ENEBCodigosDisciplinas

        Public Sub New(schoolYear As Integer, schoolAcores As Boolean)
            MyBase.New(schoolYear, schoolAcores)
        End Sub

        Private Function Provas() As List(Of ProvaFinalEnsinoBasico)
            Dim l As New List(Of ProvaFinalEnsinoBasico)
            If _SchoolYear < 2011 OrElse (_SchoolYear > 2014 AndAlso Not _SchoolAcores) Then Return l
            l.Add(New ProvaFinalEnsinoBasico("61", ProvaFinalEnsinoBasico.Portugues))
            l.Add(New ProvaFinalEnsinoBasico("62", ProvaFinalEnsinoBasico.Matematica))
            l.Add(New ProvaFinalEnsinoBasico("63", ProvaFinalEnsinoBasico.PortuguesLinguaNaoMaterna, True))
            l.Add(New ProvaFinalEnsinoBasico("64", ProvaFinalEnsinoBasico.PortuguesLinguaNaoMaterna, True))
            Return l
        End Function

        Public Function GetDisciplineCode() As DataTable
            Return ProvaFinalEnsinoBasico.Tabela(Me, Provas(), False)
        End Function

        Public Function GetProveCode() As Dictionary(Of String, Integer)
            Return ProvaFinalEnsinoBasico.Codigos(GetDisciplineCode())
        End Function
    End Class

    ''' <summary>
    ''' The 3rd cycle's national exams of the 9th year: Língua Portuguesa (22) and Matemática (23)
    ''' until the school year 2010; from 2011 the provas finais Português (91), Matemática (92) and
    ''' PLNM (93, level A2; 94, level B1). NomeOferta carries the subject's name.
    ''' </summary>
    ''' <remarks>Official codes of the 9th-year exames nacionais (to 2011) and provas finais (from 2012).</remarks>
    Public Class ENEBCodigosTerCiclo
        Inherits ENEBCodigosDisciplinas

        Public Sub New(schoolYear As Integer, schoolAcores As Boolean)
            MyBase.New(schoolYear, schoolAcores)
        End Sub

        Private Function Provas() As List(Of ProvaFinalEnsinoBasico)
            Dim l As New List(Of ProvaFinalEnsinoBasico)
            If _SchoolYear < 2011 Then
                l.Add(New ProvaFinalEnsinoBasico("22", ProvaFinalEnsinoBasico.LinguaPortuguesa))
                l.Add(New ProvaFinalEnsinoBasico("23", ProvaFinalEnsinoBasico.Matematica))
            Else
                l.Add(New ProvaFinalEnsinoBasico("91", ProvaFinalEnsinoBasico.Portugues))
                l.Add(New ProvaFinalEnsinoBasico("92", ProvaFinalEnsinoBasico.Matematica))
                l.Add(New ProvaFinalEnsinoBasico("93", ProvaFinalEnsinoBasico.PortuguesLinguaNaoMaterna, True))
                l.Add(New ProvaFinalEnsinoBasico("94", ProvaFinalEnsinoBasico.PortuguesLinguaNaoMaterna, True))
            End If
            Return l
        End Function

        Public Function GetDisciplineCode() As DataTable
            Return ProvaFinalEnsinoBasico.Tabela(Me, Provas(), True)
        End Function

        Public Function GetProveCode() As Dictionary(Of String, Integer)
            Return ProvaFinalEnsinoBasico.Codigos(GetDisciplineCode())
        End Function
    End Class

End Namespace
