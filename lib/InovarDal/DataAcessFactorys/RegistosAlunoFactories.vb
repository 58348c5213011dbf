Imports ServiceStack.OrmLite
Imports InovarDal.IdentOrmModel

Namespace DataAcessFactorys

    ''' <summary>The reads of a student's yearly records (certificate, citizenship, CLIL) in the Identificacao database.</summary>
    Public Class RegistosAlunoFactory(Of T As {RegistoAlunoBase, New})

        ''' <summary>The student's records of a school year.</summary>
        Public Shared Function [Get](idAluno As Integer, anoLetivo As Integer) As List(Of T)
            ' Abrir creates the table when it is missing, so a read on a new database returns an
            ' empty list instead of failing.
            Using db = Abrir()
                Return db.SelectParam(Of T)(Function(x) x.IdAluno = idAluno AndAlso x.AnoLetivo = anoLetivo)
            End Using
        End Function

        ''' <summary>The school years in which the student has records, newest first.</summary>
        Public Shared Function GetAnosLetivos(idAluno As Integer) As List(Of Integer)
            Using db = Abrir()
                ' The student's rows are read in full, then reduced in memory to distinct years,
                ' newest first. For example, rows for 2022, 2023 and 2023 give {2023, 2022}.
                Return db.SelectParam(Of T)(Function(x) x.IdAluno = idAluno).Select(Function(x) x.AnoLetivo).Distinct().OrderByDescending(Function(x) x).ToList()
            End Using
        End Function

        ''' <summary>
        ''' Returns an open connection, and the caller's Using disposes it.
        ''' </summary>
        Private Shared Function Abrir() As IDbConnection
            Dim db = IdentDataConnection.DBFactory.OpenDbConnection()
            ' The check looks for a table named after the model class and creates it from T when
            ' that table is missing.
            If Not db.TableExists(GetType(T).Name) Then db.CreateTable(Of T)()
            Return db
        End Function

    End Class

    ''' <summary>
    ''' Gives the inherited shared Get and GetAnosLetivos a fixed type, so callers write
    ''' RegistoCertificadoAlunoFactory.Get(...).
    ''' </summary>
    Public Class RegistoCertificadoAlunoFactory
        Inherits RegistosAlunoFactory(Of RegistoCertificadoAluno)
    End Class

    ''' <summary>
    ''' Same shared reads, bound to RegistoCidadaniaDesenvolvimento.
    ''' </summary>
    Public Class RegistoCidadaniaDesenvolvimentoFactory
        Inherits RegistosAlunoFactory(Of RegistoCidadaniaDesenvolvimento)
    End Class

    ''' <summary>
    ''' Same shared reads, bound to RegistoAprendizagemIntegradaConteudosLingua.
    ''' </summary>
    Public Class RegistoAprendizagemIntegradaConteudosLinguaFactory
        Inherits RegistosAlunoFactory(Of RegistoAprendizagemIntegradaConteudosLingua)
    End Class

End Namespace
