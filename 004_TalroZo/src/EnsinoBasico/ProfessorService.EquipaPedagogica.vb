Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' Writes the teaching team's global appreciation of an enrolment in a term (M_EquipaPedagogicaSinteses,
        ''' the record DaEquipaPedagogicaSinteses reads), creating it when missing; the support measures are
        ''' written too unless apenasApreciacao.
        ''' </summary>
        Public Sub GravaDadosEquipaPedagogica(pkMatricula As Integer, periodo As Integer, apreciacaoGlobal As String, apenasApreciacao As Boolean, medidasApoio As String, user As String, ip As String)
            Dim sintese As EquipaPedagogicaSintese = InovarDal.DALENSINOBASICO.DB.Select().From(EquipaPedagogicaSintese.Schema) _
                .Where(EquipaPedagogicaSintese.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(EquipaPedagogicaSintese.Columns.Periodo).IsEqualTo(periodo) _
                .ExecuteSingle(Of EquipaPedagogicaSintese)()
            If sintese Is Nothing Then sintese = New EquipaPedagogicaSintese() With {.Fk_Matricula = pkMatricula, .Periodo = periodo}
            sintese.ApreciacaoGlobal = apreciacaoGlobal
            ' every caller passes True with no measures (the syntheses screen writes only the appreciation)
            If Not apenasApreciacao Then sintese.MedidasApoio = medidasApoio
            sintese.Save(UtilService.BuildBySubSonic(user, If(ip, ""), 50))
        End Sub

        ''' <summary>The same for the intercalary assessment of a term (M_EquipaPedagogicaSintesesIntercalares).</summary>
        Public Sub GravaDadosEquipaPedagogicaIntercalar(pkMatricula As Integer, periodo As Integer, apreciacaoGlobal As String, apenasApreciacao As Boolean, medidasApoio As String, user As String)
            Dim sintese As EquipaPedagogicaSintesesIntercalare = InovarDal.DALENSINOBASICO.DB.Select().From(EquipaPedagogicaSintesesIntercalare.Schema) _
                .Where(EquipaPedagogicaSintesesIntercalare.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(EquipaPedagogicaSintesesIntercalare.Columns.Periodo).IsEqualTo(periodo) _
                .ExecuteSingle(Of EquipaPedagogicaSintesesIntercalare)()
            If sintese Is Nothing Then sintese = New EquipaPedagogicaSintesesIntercalare() With {.Fk_Matricula = pkMatricula, .Periodo = periodo}
            sintese.ApreciacaoGlobal = apreciacaoGlobal
            If Not apenasApreciacao Then sintese.MedidasApoio = medidasApoio
            sintese.Save(UtilService.BuildBySubSonic(user, "", 50))
        End Sub

    End Class
End Namespace
