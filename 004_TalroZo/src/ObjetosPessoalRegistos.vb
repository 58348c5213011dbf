Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

''' <summary>
''' A person's records of one staff table, as a staff transfer carries them (each record's XML, as
''' ObjPessoalDescendente keeps the dependants); written back under the receiving school's person as new rows.
''' </summary>
Public Class ObjRegistosDoFuncionario(Of T As {SubSonic.ActiveRecord(Of T), New})

    ''' <summary>
    ''' The only state shared between Carrega and GravaRegistos. Carrega fills it in key order, one
    ''' ToXML string per record, and GravaRegistos rebuilds each record from these strings.
    ''' </summary>
    Property RegistosXML As List(Of String) = New List(Of String)

    ''' <summary>
    ''' An instance built this way has an empty list, so GravaRegistos writes nothing until
    ''' RegistosXML is filled.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>The person's records of the table (those whose column ColunaFuncionario holds the person's key).</summary>
    Protected Sub Carrega(ByVal idPessoal As Integer, ByVal ColunaFuncionario As String)
        ' Table and key names come from the record type's schema, so one query shape serves every
        ' derived table.
        Dim Schema As SubSonic.TableSchema.Table = SubSonic.RecordBase(Of T).GetSchema()
        Dim PK As String = SubSonic.RecordBase(Of T).PrimaryKey.ColumnName
        ' The table, key and person column names are joined into the SQL text, and only the
        ' person's key is a parameter. Just the keys are read here; each full record is then
        ' loaded by LoadByKey, one query per record.
        Dim Tb As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT " & PK & " FROM " & Schema.Name & " WHERE (" & ColunaFuncionario & " = @ID) ORDER BY " & PK,
                                    SQL.Parameter("ID", idPessoal))
        For Each R As DataRow In Tb.Rows
            Dim Reg As New T()
            Reg.LoadByKey(R(PK))
            ' ToXML keeps every column, the key and person column included; GravaRegistos
            ' overwrites those two.
            RegistosXML.Add(Reg.ToXML())
        Next
    End Sub

    ''' <summary>The records read back, each as a new row of the person idPessoal (its key cleared); Ajusta may change each one, or refuse it (False).</summary>
    Protected Sub GravaRegistos(ByVal idPessoal As Integer, ByVal ColunaFuncionario As String, ByVal UtilizadorLOG As String, Optional ByVal Ajusta As Func(Of T, Boolean) = Nothing)
        Dim PK As String = SubSonic.RecordBase(Of T).PrimaryKey.ColumnName
        For Each Xml As String In RegistosXML
            Dim Reg As T = New T().NewFromXML(Xml)
            ' Setting the key to 0 and then calling MarkNew makes Save insert a new row instead of
            ' updating the row that carries the sending school's key.
            Reg.SetColumnValue(PK, 0)
            ' The record is rebound to the receiving person before Ajusta runs, so Ajusta sees its
            ' final owner.
            Reg.SetColumnValue(ColunaFuncionario, idPessoal)
            ' Ajusta returning False skips only this record; the records after it are still
            ' written.
            If Ajusta IsNot Nothing AndAlso Not Ajusta(Reg) Then Continue For
            Reg.MarkNew()
            Reg.Save(UtilizadorLOG)
        Next
    End Sub

End Class

''' <summary>The person's deductions; their deduction is matched in the receiving school by name, else by kind.</summary>
Public Class ObjPessoalDesconto
    Inherits ObjRegistosDoFuncionario(Of PessoalDesconto)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        ' Reads the person's deductions into RegistosXML at construction.
        Carrega(idPessoal, PessoalDesconto.Columns.Fk_Pessoal)
    End Sub
    ''' <summary>Writes the deductions; TabelaDescontosXML (the sending school's deductions) lets each be matched to a local one, else the key stays.</summary>
    Public Sub Grava(ByVal idPessoal As Integer, ByVal TabelaDescontosXML As List(Of String), ByVal UtilizadorLOG As String)
        ' The sending school's deductions are indexed by key, and a repeated key keeps the last
        ' one. A Nothing TabelaDescontosXML gives an empty index.
        Dim Origem As New Dictionary(Of Integer, Desconto)
        For Each X As String In If(TabelaDescontosXML, New List(Of String))
            Dim D As Desconto = New Desconto().NewFromXML(X)
            Origem(D.Pk_Desconto) = D
        Next
        ' All local deductions are read once, before the loop, and searched in memory for each
        ' record.
        Dim Locais As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT " & Desconto.Columns.Pk_Desconto & ", " & Desconto.Columns.DescontoX & ", " & Desconto.Columns.TipoDesconto & " FROM " & Tables.Desconto)
        GravaRegistos(idPessoal, PessoalDesconto.Columns.Fk_Pessoal, UtilizadorLOG,
                      Function(r)
                          ' A deduction key not found in the sending table is kept as it is, and
                          ' the record is written unchanged.
                          If Not Origem.ContainsKey(r.Fk_Desconto) Then Return True
                          Dim O As Desconto = Origem(r.Fk_Desconto)
                          ' Names are compared after trimming, and the first row wins: "Quota " in
                          ' the sending table matches a local "Quota".
                          Dim L As DataRow = Locais.Rows.Cast(Of DataRow).FirstOrDefault(Function(x) Trim(x.Try(Desconto.Columns.DescontoX, "")) = Trim(If(O.DescontoX, "")))
                          ' The fallback takes the first local row of the same TipoDesconto
                          ' whatever its name, so two local deductions of one kind cannot be told
                          ' apart here.
                          If L Is Nothing Then L = Locais.Rows.Cast(Of DataRow).FirstOrDefault(Function(x) x.Try(Desconto.Columns.TipoDesconto, 0) = O.TipoDesconto)
                          ' With neither match the record is refused and not written.
                          ' ObjPessoalEscalo differs: there an unmatched echelon keeps its key.
                          If L Is Nothing Then Return False
                          r.Fk_Desconto = L.Try(Desconto.Columns.Pk_Desconto, 0)
                          Return True
                      End Function)
    End Sub
End Class

''' <summary>The sending school's deductions table (to match the person's deductions).</summary>
Public Class ObjTabelaDescontos
    Property TabelaDescontosXML As List(Of String) = New List(Of String)
    Public Sub New()
    End Sub
    ''' <summary>Every deduction of the table (the argument names the payroll, 1 as BuildObject passes it).</summary>
    Public Sub New(ByVal IDEscola As Integer)
        ' Only keys are read here. Each deduction is then loaded by the Desconto(key) constructor
        ' and serialized, one query per deduction; Grava indexes these by Pk_Desconto.
        Dim Tb As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT " & Desconto.Columns.Pk_Desconto & " FROM " & Tables.Desconto)
        For Each R As DataRow In Tb.Rows
            TabelaDescontosXML.Add(New Desconto(R(Desconto.Columns.Pk_Desconto)).ToXML())
        Next
    End Sub
End Class

''' <summary>The person's pay echelons; their echelon is matched in the receiving school by index and position.</summary>
Public Class ObjPessoalEscalo
    Inherits ObjRegistosDoFuncionario(Of PessoalEscalo)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        ' PessoalEscalo links to the person through IDFuncionario, not Fk_Pessoal as the other
        ' tables here do.
        Carrega(idPessoal, PessoalEscalo.Columns.IDFuncionario)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal EscaloesXML As List(Of String), ByVal UtilizadorLOG As String)
        ' Indexed by Pk_Escaloes; a repeated key keeps the last one, and a Nothing EscaloesXML
        ' gives an empty index.
        Dim Origem As New Dictionary(Of Integer, Escalo)
        For Each X As String In If(EscaloesXML, New List(Of String))
            Dim E As Escalo = New Escalo().NewFromXML(X)
            Origem(E.Pk_Escaloes) = E
        Next
        ' Local echelons are read once, with index and name, for in-memory matching.
        Dim Locais As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT " & Escalo.Columns.Pk_Escaloes & ", " & Escalo.Columns.Indice & ", " & Escalo.Columns.Escalao & " FROM " & Tables.Escalo)
        GravaRegistos(idPessoal, PessoalEscalo.Columns.IDFuncionario, UtilizadorLOG,
                      Function(r)
                          ' An echelon key unknown to the sending list is kept, and the record is
                          ' written as is.
                          If Not Origem.ContainsKey(r.IDEscalao) Then Return True
                          Dim O As Escalo = Origem(r.IDEscalao)
                          ' A local row matches only when Indice, compared exactly as Double, and
                          ' the trimmed Escalao both agree. For example, index 245 with "3"
                          ' matches only a row holding 245 and "3".
                          Dim L As DataRow = Locais.Rows.Cast(Of DataRow).FirstOrDefault(Function(x) x.Try(Of Double)(Escalo.Columns.Indice, 0) = O.Indice AndAlso Trim(x.Try(Escalo.Columns.Escalao, "")) = Trim(If(O.Escalao, "")))
                          ' Without a match IDEscalao keeps the sending school's key, and the
                          ' record is still written.
                          If L IsNot Nothing Then r.IDEscalao = L.Try(Escalo.Columns.Pk_Escaloes, 0)
                          Return True
                      End Function)
    End Sub

    ''' <summary>The sending school's echelons the person's records refer to.</summary>
    Public Class ObjEscaloes
        Property EscalaoXML As List(Of String) = New List(Of String)
        Public Sub New()
        End Sub
        Public Sub New(ByVal idPessoal As Integer)
            ' DISTINCT means an echelon referred to by several of the person's records is
            ' serialized once.
            Dim Tb As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT DISTINCT " & PessoalEscalo.Columns.IDEscalao & " AS ID FROM " & Tables.PessoalEscalo & " WHERE (" &
                                        PessoalEscalo.Columns.IDFuncionario & " = @ID)", SQL.Parameter("ID", idPessoal))
            For Each R As DataRow In Tb.Rows
                Dim E As New Escalo(R("ID"))
                ' A key with no echelon row loads as a new, empty record (IsNew) and is skipped.
                If Not E.IsNew Then EscalaoXML.Add(E.ToXML())
            Next
        End Sub
    End Class
End Class

''' <summary>
''' Grava passes no Ajusta, so every record is written with only its key and person column changed.
''' Any other reference it holds keeps the sending school's value. The next five classes and Tempos
''' and ObjRegBioAccaoFormacao work the same way.
''' </summary>
Public Class ObjPessoalDiasSemanaSubrefeicao
    Inherits ObjRegistosDoFuncionario(Of PessoalDiasSemanaSubRefeicao)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        Carrega(idPessoal, PessoalDiasSemanaSubRefeicao.Columns.Fk_Pessoal)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        GravaRegistos(idPessoal, PessoalDiasSemanaSubRefeicao.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

Public Class ObjPessoalEstagio
    Inherits ObjRegistosDoFuncionario(Of PessoalEstagio)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        ' Reads the person's internship rows at construction.
        Carrega(idPessoal, PessoalEstagio.Columns.Fk_Pessoal)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        GravaRegistos(idPessoal, PessoalEstagio.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

Public Class ObjPessoalHabilitaco
    Inherits ObjRegistosDoFuncionario(Of PessoalHabilitaco)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        Carrega(idPessoal, PessoalHabilitaco.Columns.Fk_Pessoal)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        ' Each call inserts the rows again as new ones.
        GravaRegistos(idPessoal, PessoalHabilitaco.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

Public Class ObjPessoalSubsidioFamiliar
    Inherits ObjRegistosDoFuncionario(Of PessoalSubsidioFamiliar)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        ' Reads the person's family allowance rows at construction.
        Carrega(idPessoal, PessoalSubsidioFamiliar.Columns.Fk_Pessoal)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        GravaRegistos(idPessoal, PessoalSubsidioFamiliar.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

Public Class ObjPessoalSubstTemporarium
    Inherits ObjRegistosDoFuncionario(Of PessoalSubstTemporarium)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        Carrega(idPessoal, PessoalSubstTemporarium.Columns.Fk_Pessoal)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        ' Like the other plain copies, the rows are written in the key order Carrega read them.
        GravaRegistos(idPessoal, PessoalSubstTemporarium.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

Public Class ObjPessoalProgressaoCarreira
    Inherits ObjRegistosDoFuncionario(Of PessoalProgressaoCarreira)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        ' Reads the person's career progression rows at construction.
        Carrega(idPessoal, PessoalProgressaoCarreira.Columns.Fk_Pessoal)
    End Sub
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        GravaRegistos(idPessoal, PessoalProgressaoCarreira.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

''' <summary>The person's service time lines.</summary>
Public Class Tempos
    Inherits ObjRegistosDoFuncionario(Of PessoalTempoServico)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        Carrega(idPessoal, PessoalTempoServico.Columns.Fk_Pessoal)
    End Sub
    ''' <summary>
    ''' Every call inserts the service time rows as new rows, so writing the same instance twice for
    ''' one person doubles them.
    ''' </summary>
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        GravaRegistos(idPessoal, PessoalTempoServico.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class

''' <summary>The person's training actions (the biographical record).</summary>
Public Class ObjRegBioAccaoFormacao
    Inherits ObjRegistosDoFuncionario(Of RegBioAccaoFormacao)
    Public Sub New()
    End Sub
    Public Sub New(ByVal idPessoal As Integer)
        Carrega(idPessoal, RegBioAccaoFormacao.Columns.Fk_Pessoal)
    End Sub
    ''' <summary>
    ''' Only the key and Fk_Pessoal are replaced; every other column of each training action is
    ''' written as read from the sending school.
    ''' </summary>
    Public Sub Grava(ByVal idPessoal As Integer, ByVal UtilizadorLOG As String)
        GravaRegistos(idPessoal, RegBioAccaoFormacao.Columns.Fk_Pessoal, UtilizadorLOG)
    End Sub
End Class
