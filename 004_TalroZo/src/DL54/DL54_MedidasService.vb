' Reads, saves, reorders and deletes DL54 measure records through the data layer and maps each
' stored row to the domain DL54_Medida type. Both Load overloads filter by school year and share
' BuildMedidas for the mapping. Save does the reverse mapping and writes the generated Id back
' onto the caller's object. UpdateOrdem first reduces a list to one order per Id, then issues one
' partial update per measure on a single connection. The CodInterno constants let code find
' specific measures by CodigoInterno instead of by Id.
Imports InovarDal.IdentDataConnection.DBFactory
Imports InovarDal.OrmBaseWithStatus
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite


Namespace DL54
    Partial Public Class DL54_MedidasService
        ''' <summary>
        ''' as medidas de Acomodações Curriculares têm que ser a 2.ª (por agora)
        ''' </summary>
        ''' <remarks></remarks>
        Public Const CodInternoAcomodacoesCurriculares As Integer = 2
        ''' <summary>
        ''' as medidas de Adaptações Significativas têm que ser a 12.ª (por agora)
        ''' </summary>
        ''' <remarks></remarks>
        Public Const CodInternoAdaptacoesSignificativas As Integer = 12


        ''' <summary>
        ''' Internal code 14, matched against CodigoInterno in the same way as the neighbouring
        ''' constants.
        ''' </summary>
        Public Const CodInternoEnsinoEstruturado As Integer = 14

        ''' <summary>
        ''' as medidas de Autonomia Pessoal e Social têm que ser a 15.ª (por agora)
        ''' </summary>
        ''' <remarks></remarks>
        Public Const CodInternoAutonomiaPessoalSocial As Integer = 15

        ''' <summary>
        ''' as medidas de Proposta Individual de Trabalho são a 13.ª (por agora)
        ''' </summary>
        ''' <remarks></remarks>
        Public Const CodInternoPIT As Integer = 13

        ''' <summary>
        ''' Reads the Ativa column of the given year's measure whose CodigoInterno is 2, so each
        ''' school year is expected to hold its own row for that code.
        ''' </summary>
        Public Shared Function IsMedidaAcomodacoesCurricularesAtiva(anoLetivo As Integer) As Boolean
            Return GetScalar(Of InovarDal.IdentOrmModel.DL54_Medida, Boolean)(Function(x) x.Ativa, Function(w) w.AnoLetivo = anoLetivo AndAlso w.CodigoInterno = CodInternoAcomodacoesCurriculares)
        End Function

        ''' <summary>
        ''' Returns the three categories in a fixed order: Universais, Seletivas, Adicionais.
        ''' </summary>
        Private Shared Function GetCategoriasMedidas() As List(Of DL54_Medida_Categoria)
            Dim l As New List(Of DL54_Medida_Categoria)
            l.Add(DL54_Medida_Categoria.Universais)
            l.Add(DL54_Medida_Categoria.Seletivas)

            l.Add(DL54_Medida_Categoria.Adicionais)

            Return l
        End Function


        Public Shared Function Load(anoLetivo As Integer) As List(Of DL54_Medida)
            ' Returns every measure of the year, whether active or not.
            Dim fromBD = InovarDal.IdentDataConnection.Select(Of InovarDal.IdentOrmModel.DL54_Medida)(Function(x) x.AnoLetivo = anoLetivo)

            Return BuildMedidas(fromBD)
        End Function

        Public Shared Function Load(anoLetivo As Integer, ativas As Boolean) As List(Of DL54_Medida)
            ' Filters on equality, so passing False returns only the inactive measures rather than
            ' all of them.
            Dim fromBD = InovarDal.IdentDataConnection.Select(Of InovarDal.IdentOrmModel.DL54_Medida)(Function(x) x.AnoLetivo = anoLetivo AndAlso x.Ativa = ativas)

            Return BuildMedidas(fromBD)
        End Function


        Friend Shared Function BuildMedidas(fromBD As IEnumerable(Of InovarDal.IdentOrmModel.DL54_Medida)) As List(Of DL54_Medida)
            ' Builds a new domain object per row and resolves IdCategoria through
            ' DL54_Medida_Categoria.FromID. The category is the third argument here but the second
            ' in Save's storage constructor, so keep both in step when adding fields.
            Return fromBD.Select(Function(m) New DL54_Medida(m.Id, m.Descricao, DL54_Medida_Categoria.FromID(m.IdCategoria), m.Oficial, m.Ativa, m.Ordem, m.CodigoInterno, m.AnoLetivo)).ToList()
        End Function


        Public Shared Function Save(m As DL54_Medida, user As String, ip As String) As DL54_Medida
            ' The storage row takes the category's Id, so m.Categoria must be set or this line
            ' raises a NullReferenceException.
            Dim newM As New InovarDal.IdentOrmModel.DL54_Medida(m.Id, m.Categoria.Id, m.Descricao, m.Oficial, m.Ativa, m.Ordem, m.CodigoInterno, m.AnoLetivo)
            Dim r = InovarDal.IdentDataConnection.Save(newM, TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))

            ' Copies the Id returned by Save onto the caller's object, so a newly inserted measure
            ' gets its generated Id and the same instance is returned.
            m.Id = r.Id
            Return m
        End Function

        Public Shared Function GetNextOrdem(idCategoria As Integer) As Integer
            ' The next position is one past the category's highest Ordem; for example, a maximum
            ' of 7 gives 8.
            Return GetMaxOrdem(idCategoria) + 1
        End Function

        Public Shared Sub Delete(m As DL54_Medida, user As String, ip As String)
            DeleteByIdParam(Of InovarDal.IdentOrmModel.DL54_Medida)(m.Id)
        End Sub

        ''' <summary>
        ''' True when at least one DL54_ProcessoMedidas row references this measure.
        ''' </summary>
        Public Shared Function IsEmUso(idMedida As Integer) As Boolean
            Return InovarDal.IdentDataConnection.Any(Of DL54_ProcessoMedidas)(Function(x) x.IdMedida = idMedida)
        End Function


        Public Shared Sub UpdateOrdem(medidas As List(Of DL54_Medida), user As String, ip As String)
            ' Grouping by Id stops ToDictionary from throwing on duplicate entries, and the first
            ' occurrence wins. For example, Id 5 listed with orders 3 and 4 maps to 5→3.
            Dim idsOrdens As Dictionary(Of Integer, Integer) = medidas.GroupBy(Function(x) x.Id).ToDictionary(Function(x) x.Key, Function(z) z.First().Ordem)
            UpdateOrdem(idsOrdens, user, ip)
        End Sub

        Private Shared Sub UpdateOrdem(idsOrdens As Dictionary(Of Integer, Integer), user As String, ip As String)
            ' Built once, so every row updated in this batch gets the same ModifiedBy value.
            Dim subSonicBy = TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)
            ' One connection serves every update and no transaction is opened here, so a failure
            ' partway leaves the earlier rows already reordered.
            Using db = OpenDbConnection()
                For Each kvp In idsOrdens
                    Dim id As Integer = kvp.Key
                    Dim ordem = kvp.Value
                    ' UpdateOnly writes only Ordem, ModifiedBy and ModifiedOn to the row matching
                    ' id and ignores the other fields of the new object. Copying the key into a
                    ' local gives each filter lambda that iteration's value.
                    db.UpdateOnly(New InovarDal.IdentOrmModel.DL54_Medida With {.Ordem = ordem, .ModifiedBy = subSonicBy, .ModifiedOn = Now}, Function(x) New With {x.Ordem, x.ModifiedBy, x.ModifiedOn}, Function(z) z.Id = id)
                Next
            End Using
        End Sub
    End Class
End Namespace
