Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' The teaching team's global appreciation and support measures of an enrolment in a term
        ''' (M_EquipaPedagogicaSinteses); an empty record when none was written.
        ''' </summary>
        Public Function DaEquipaPedagogicaSinteses(pkMatricula As Integer, periodo As Integer) As EquipaPedagogicaSintese
            Dim sintese As EquipaPedagogicaSintese = InovarDal.DALENSINOBASICO.DB.Select().From(EquipaPedagogicaSintese.Schema) _
                .Where(EquipaPedagogicaSintese.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(EquipaPedagogicaSintese.Columns.Periodo).IsEqualTo(periodo) _
                .ExecuteSingle(Of EquipaPedagogicaSintese)()
            Return If(sintese, New EquipaPedagogicaSintese())
        End Function

        ''' <summary>
        ''' The same for the intercalary assessment of a term (M_EquipaPedagogicaSintesesIntercalares).
        ''' </summary>
        Public Function DaEquipaPedagogicaSintesesIntercalar(pkMatricula As Integer, periodo As Integer) As EquipaPedagogicaSintesesIntercalare
            Dim sintese As EquipaPedagogicaSintesesIntercalare = InovarDal.DALENSINOBASICO.DB.Select().From(EquipaPedagogicaSintesesIntercalare.Schema) _
                .Where(EquipaPedagogicaSintesesIntercalare.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(EquipaPedagogicaSintesesIntercalare.Columns.Periodo).IsEqualTo(periodo) _
                .ExecuteSingle(Of EquipaPedagogicaSintesesIntercalare)()
            Return If(sintese, New EquipaPedagogicaSintesesIntercalare())
        End Function

    End Class
End Namespace
