Namespace Consulta.Administracao
    Partial Public Class API

        Private Const ChavePreferencias As String = "Consulta.Administracao.Preferences"

        ''' <summary>The consultation module's settings, as stored in the model store (the defaults when never saved).</summary>
        Public Function Load() As Preferences
            Return If(NewModelPersistence.DeSerializeModel(Of Preferences)(ChavePreferencias), New Preferences())
        End Function

        ''' <summary>Stores the consultation module's settings.</summary>
        Public Sub Save(preferencias As Preferences)
            NewModelPersistence.SerializeModel(preferencias, ChavePreferencias)
        End Sub

    End Class

    Partial Public Class Preferences
        ''' <summary>The enrolment renewal form shows the year the student goes to (off unless set).</summary>
        Public Property MostraAnoBoletimMatricula As Boolean
    End Class
End Namespace
